' Turns the lines held in BraillePattern into a raw byte file for the chosen kind of braille
' embosser and sends that file to a Windows printer; one writer also uses InkPattern.
' StampaTestoInBraille asks for the printer, saves the settings and picks a CreaFileRaw writer by
' gsTipoStampanteBraille. Each writer may emit a header of escape bytes built from the 256-row
' character table and the page-size globals, then writes the lines with CR LF and form feeds
' between pages. The ConvertBraillePattern routines rewrite BraillePattern in place and have to
' run before a writer. Settings persist through SaveBraillePrintSettings and
' LoadBraillePrintSettings in a fixed binary order.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports TalteVan
Imports System.Data.OleDb
Imports System.Text
Imports Lanvono.Lib.Utils

Module StampaInBraille
    Private Const CODE_SOH As Integer = 1 'Start of Heading 
    Private Const CODE_STX As Integer = 2 'Start of Text 
    ''' <summary>
    ''' CODE_ETX is written once, as the last byte of the CreaFileRawGeminiSuper output.
    ''' </summary>
    Private Const CODE_ETX As Integer = 3 'End of text 
    ''' <summary>
    ''' CODE_FF is the byte every CreaFileRaw writer puts between pages; none of them writes one
    ''' after the last counted page.
    ''' </summary>
    Private Const CODE_FF As Integer = 12 'Form Feed 
    Private Const CODE_ESC As Integer = 27 'Escape 
    '
    ' Table number in command code 1Bx43 
    '
    Private Const EBCC As Integer = 0
    Private Const NABCC8 As Integer = 1
    Private Const NABCC6 As Integer = 2
    '
    ' Command code 1BxD0 
    '
    Private Const CODE_C As Integer = &H43
    Private Const CODE_H As Integer = &H48
    Private Const CODE_V As Integer = &H56
    Private Const CODE_I As Integer = &H49
    Private Const CODE_B As Integer = &H42
    Private Const CODE_M As Integer = &H4D
    Private Const CODE_t As Integer = &H74

    Private Const PRINTING_MODE_SINGLE_SIDE_BRAILLE As Integer = 0
    Private Const PRINTING_MODE_SINGLE_SIDE_BACK_BRAILLE As Integer = 1
    Private Const PRINTING_MODE_SINGLE_SIDE_BRAILLE_INK As Integer = 2

#Region "ITA BRAILLE Table revision 2009"

    '
    ' Actually pattern characters are:
    ' - ASCII value in base 10
    ' - ASCII value in base 16
    ' - Mnemonic
    ' - SGML encoded
    ' - SGML entity
    ' - Description
    ' - Dot positions (ex: 146)
    ' - Bit pattern of the dots as hex value
    '
    Public BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(,) As String = {
                                        {"0", "00", "NUL", "@#000;", "", "Null char", "", "00"},
                                        {"1", "01", "SOH", "@#001;", "", "Start of Heading", "", "00"},
                                        {"2", "02", "STX", "@#002;", "", "Start of Text", "", "00"},
                                        {"3", "03", "ETX", "@#003;", "", "End of text", "", "00"},
                                        {"4", "04", "EOT", "@#004;", "", "End of transmission", "", "00"},
                                        {"5", "05", "ENQ", "@#005;", "", "Enquiry", "", "00"},
                                        {"6", "06", "ACK", "@#006;", "", "Acknowledgement", "", "00"},
                                        {"7", "07", "BEL", "@#007;", "", "Bell", "", "00"},
                                        {"8", "08", "BS", "@#008;", "", "Back Space", "", "00"},
                                        {"9", "09", "HT", "@#009;", "", "Horizontal Tab", "", "00"},
                                        {"10", "0A", "LF", "@#010;", "", "Line Feed", "", "00"},
                                        {"11", "0B", "VT", "@#011;", "", "Vertical Tab", "", "00"},
                                        {"12", "0C", "FF", "@#012;", "", "Form Feed", "", "00"},
                                        {"13", "0D", "CR", "@#013;", "", "Carriage Return", "", "00"},
                                        {"14", "0E", "SO", "@#014;", "", "Shift Out / X-On", "", "00"},
                                        {"15", "0F", "SI", "@#015;", "", "Shift In / X-Off", "", "00"},
                                        {"16", "10", "DLE", "@#016;", "", "Data Line Escape", "", "00"},
                                        {"17", "11", "DC1", "@#017;", "", "Device Control 1", "", "00"},
                                        {"18", "12", "DC2", "@#018;", "", "Device Control 2", "", "00"},
                                        {"19", "13", "DC3", "@#019;", "", "Device Control 3", "", "00"},
                                        {"20", "14", "DC4", "@#020;", "", "Device Control 4", "", "00"},
                                        {"21", "15", "NAK", "@#021;", "", "Negative Acknowledgement", "", "00"},
                                        {"22", "16", "SYN", "@#022;", "", "Synchronous Idle", "", "00"},
                                        {"23", "17", "ETB", "@#023;", "", "End of Transmit Block", "", "00"},
                                        {"24", "18", "CAN", "@#024;", "", "Cancel", "", "00"},
                                        {"25", "19", "EM", "@#025;", "", "End of Medium", "", "00"},
                                        {"26", "1A", "SUB", "@#026;", "", "Substitute", "", "00"},
                                        {"27", "1B", "ESC", "@#027;", "", "Escape", "", "00"},
                                        {"28", "1C", "FS", "@#028;", "", "File Separator", "", "00"},
                                        {"29", "1D", "GS", "@#029;", "", "Group Separator", "", "00"},
                                        {"30", "1E", "RS", "@#030;", "", "Record Separator", "", "00"},
                                        {"31", "1F", "US", "@#031;", "", "Unit Separator", "", "00"},
                                        {"32", "20", " ", "@#32;", "", "Space", "", "00"},
                                        {"33", "21", "!", "@#33;", "", "Exclamation mark", "235", "16"},
                                        {"34", "22", """", "@#34;", "&quot;", "Double quotes", "4", "08"},
                                        {"35", "23", "#", "@#35;", "", "Number", "3456", "3C"},
                                        {"36", "24", "$", "@#36;", "", "Dollar", "46", "28"},
                                        {"37", "25", "%", "@#37;", "", "Percentual", "123456", "3F"},
                                        {"38", "26", "&", "@#38;", "&amp;", "Ampersand", "12346", "2F"},
                                        {"39", "27", "'", "@#39;", "", "Single quote", "3", "04"},
                                        {"40", "28", "(", "@#40;", "", "Open parenthesis", "2356", "36"},
                                        {"41", "29", ")", "@#41;", "", "Close parenthesis", "2356", "36"},
                                        {"42", "2A", "*", "@#42;", "", "Asterisk", "35", "14"},
                                        {"43", "2B", "+", "@#43;", "", "Plus", "235", "16"},
                                        {"44", "2C", ",", "@#44;", "", "Comma", "2", "02"},
                                        {"45", "2D", "-", "@#45;", "", "Hyphen", "36", "24"},
                                        {"46", "2E", ".", "@#46;", "", "Period, dot or full stop", "256", "32"},
                                        {"47", "2F", "/", "@#47;", "", "Slash or divide", "13", "05"},
                                        {"48", "30", "0", "@#48;", "", "Zero", "245", "1A"},
                                        {"49", "31", "1", "@#49;", "", "One", "1", "01"},
                                        {"50", "32", "2", "@#50;", "", "Two", "12", "03"},
                                        {"51", "33", "3", "@#51;", "", "Three", "14", "09"},
                                        {"52", "34", "4", "@#52;", "", "Four", "145", "19"},
                                        {"53", "35", "5", "@#53;", "", "Five", "15", "11"},
                                        {"54", "36", "6", "@#54;", "", "Six", "124", "0B"},
                                        {"55", "37", "7", "@#55;", "", "Seven", "1245", "1B"},
                                        {"56", "38", "8", "@#56;", "", "Eight", "125", "13"},
                                        {"57", "39", "9", "@#57;", "", "Nine", "24", "0A"},
                                        {"58", "3A", ":", "@#58;", "", "Colon", "25", "12"},
                                        {"59", "3B", ";", "@#59;", "", "Semicolon", "23", "06"},
                                        {"60", "3C", "<", "@#60;", "&lt;", "Less than", "126", "23"},
                                        {"61", "3D", "=", "@#61;", "", "Equals", "2356", "36"},
                                        {"62", "3E", ">", "@#62;", "&gt;", "Greater than", "345", "1C"},
                                        {"63", "3F", "?", "@#63;", "", "Question mark", "26", "22"},
                                        {"64", "40", "@", "@#64;", "", "At simbol", "345", "1C"},
                                        {"65", "41", "A", "@#65;", "", "Uppercase A", "1", "01"},
                                        {"66", "42", "B", "@#66;", "", "Uppercase B", "12", "03"},
                                        {"67", "43", "C", "@#67;", "", "Uppercase C", "14", "09"},
                                        {"68", "44", "D", "@#68;", "", "Uppercase D", "145", "19"},
                                        {"69", "45", "E", "@#69;", "", "Uppercase E", "15", "11"},
                                        {"70", "46", "F", "@#70;", "", "Uppercase F", "124", "0B"},
                                        {"71", "47", "G", "@#71;", "", "Uppercase G", "1245", "1B"},
                                        {"72", "48", "H", "@#72;", "", "Uppercase H", "125", "13"},
                                        {"73", "49", "I", "@#73;", "", "Uppercase I", "24", "0A"},
                                        {"74", "4A", "J", "@#74;", "", "Uppercase J", "245", "1A"},
                                        {"75", "4B", "K", "@#75;", "", "Uppercase K", "13", "05"},
                                        {"76", "4C", "L", "@#76;", "", "Uppercase L", "123", "07"},
                                        {"77", "4D", "M", "@#77;", "", "Uppercase M", "134", "0D"},
                                        {"78", "4E", "N", "@#78;", "", "Uppercase N", "1345", "1D"},
                                        {"79", "4F", "O", "@#79;", "", "Uppercase O", "135", "15"},
                                        {"80", "50", "P", "@#80;", "", "Uppercase P", "1234", "0F"},
                                        {"81", "51", "Q", "@#81;", "", "Uppercase Q", "12345", "1F"},
                                        {"82", "52", "R", "@#82;", "", "Uppercase R", "1235", "17"},
                                        {"83", "53", "S", "@#83;", "", "Uppercase S", "234", "0E"},
                                        {"84", "54", "T", "@#84;", "", "Uppercase T", "2345", "1E"},
                                        {"85", "55", "U", "@#85;", "", "Uppercase U", "136", "25"},
                                        {"86", "56", "V", "@#86;", "", "Uppercase V", "1236", "27"},
                                        {"87", "57", "W", "@#87;", "", "Uppercase W", "2456", "3A"},
                                        {"88", "58", "X", "@#88;", "", "Uppercase X", "1346", "2D"},
                                        {"89", "59", "Y", "@#89;", "", "Uppercase Y", "13456", "3D"},
                                        {"90", "5A", "Z", "@#90;", "", "Uppercase Z", "1356", "35"},
                                        {"91", "5B", "[", "@#91;", "", "Opening bracket", "12356", "37"},
                                        {"92", "5C", "\", "@#92;", "", "Backslash", "34", "0C"},
                                        {"93", "5D", "]", "@#93;", "", "Closing bracket", "23456", "3E"},
                                        {"94", "5E", "^", "@#94;", "", "Caret - Circumflex", "", "00"},
                                        {"95", "5F", "_", "@#95;", "", "Underscore", "456", "38"},
                                        {"96", "60", "`", "@#96;", "", "Grave accent", "", "00"},
                                        {"97", "61", "a", "@#97;", "", "Lowercase a", "1", "01"},
                                        {"98", "62", "b", "@#98;", "", "Lowercase b", "12", "03"},
                                        {"99", "63", "c", "@#99;", "", "Lowercase c", "14", "09"},
                                        {"100", "64", "d", "@#100;", "", "Lowercase d", "145", "19"},
                                        {"101", "65", "e", "@#101;", "", "Lowercase e", "15", "11"},
                                        {"102", "66", "f", "@#102;", "", "Lowercase f", "124", "0B"},
                                        {"103", "67", "g", "@#103;", "", "Lowercase g", "1245", "1B"},
                                        {"104", "68", "h", "@#104;", "", "Lowercase h", "125", "13"},
                                        {"105", "69", "i", "@#105;", "", "Lowercase i", "24", "0A"},
                                        {"106", "6A", "j", "@#106;", "", "Lowercase j", "245", "1A"},
                                        {"107", "6B", "k", "@#107;", "", "Lowercase k", "13", "05"},
                                        {"108", "6C", "l", "@#108;", "", "Lowercase l", "123", "07"},
                                        {"109", "6D", "m", "@#109;", "", "Lowercase m", "134", "0D"},
                                        {"110", "6E", "n", "@#110;", "", "Lowercase n", "1345", "1D"},
                                        {"111", "6F", "o", "@#111;", "", "Lowercase o", "135", "15"},
                                        {"112", "70", "p", "@#112;", "", "Lowercase p", "1234", "0F"},
                                        {"113", "71", "q", "@#113;", "", "Lowercase q", "12345", "1F"},
                                        {"114", "72", "r", "@#114;", "", "Lowercase r", "1235", "17"},
                                        {"115", "73", "s", "@#115;", "", "Lowercase s", "234", "0E"},
                                        {"116", "74", "t", "@#116;", "", "Lowercase t", "2345", "1E"},
                                        {"117", "75", "u", "@#117;", "", "Lowercase u", "136", "25"},
                                        {"118", "76", "v", "@#118;", "", "Lowercase v", "1236", "27"},
                                        {"119", "77", "w", "@#119;", "", "Lowercase w", "2456", "3A"},
                                        {"120", "78", "x", "@#120;", "", "Lowercase x", "1346", "2D"},
                                        {"121", "79", "y", "@#121;", "", "Lowercase y", "13456", "3D"},
                                        {"122", "7A", "z", "@#122;", "", "Lowercase z", "1356", "35"},
                                        {"123", "7B", "{", "@#123;", "", "Opening brace", "12346", "2F"},
                                        {"124", "7C", "|", "@#124;", "", "Vertical bar", "34", "0C"},
                                        {"125", "7D", "}", "@#125;", "", "Closing brace", "13456", "3D"},
                                        {"126", "7E", "~", "@#126;", "", "Equivalency sign - Tilde", "2345", "1E"},
                                        {"127", "7F", "⌂", "@#127;", "", "", "", "00"},
                                        {"128", "80", "€", "@#128;", "&euro;", "Euro sign", "15", "11"},
                                        {"129", "81", "", "@#129;", "", "", "", "00"},
                                        {"130", "82", "‚", "@#130;", "&sbquo;", "Single low-9 quotation mark", "6", "20"},
                                        {"131", "83", "ƒ", "@#131;", "&fnof;", "Latin small letter f with hook", "124", "0B"},
                                        {"132", "84", "„", "@#132;", "&bdquo;", "Double low-9 quotation mark", "4", "08"},
                                        {"133", "85", "…", "@#133;", "&hellip;", "Horizontal ellipsis", "", "00"},
                                        {"134", "86", "†", "@#134;", "&dagger;", "Dagger", "", "00"},
                                        {"135", "87", "‡", "@#135;", "&Dagger;", "Double dagger", "", "00"},
                                        {"136", "88", "ˆ", "@#136;", "&circ;", "Modifier letter circumflex accent", "", "00"},
                                        {"137", "89", "‰", "@#137;", "&permil;", "Per mille sign", "", "00"},
                                        {"138", "8A", "Š", "@#138;", "&Scaron;", "Latin capital letter S with caron", "156", "31"},
                                        {"139", "8B", "‹", "@#139;", "&lsaquo;", "Single left-pointing angle quotation", "126", "23"},
                                        {"140", "8C", "Œ", "@#140;", "&OElig;", "Latin capital ligature OE", "", "00"},
                                        {"141", "8D", "", "@#141;", "", "", "", "00"},
                                        {"142", "8E", "Ž", "@#142;", "", "Latin capital letter Z with caron", "2346", "2E"},
                                        {"143", "8F", "", "@#143;", "", "", "", "00"},
                                        {"144", "90", "", "@#144;", "", "", "", "00"},
                                        {"145", "91", "‘", "@#145;", "&lsquo;", "Left single quotation mark", "6", "20"},
                                        {"146", "92", "’", "@#146;", "&rsquo;", "Right single quotation mark", "6", "20"},
                                        {"147", "93", """", "@#147;", "&ldquo;", "Left double quotation mark", "4", "08"},
                                        {"148", "94", """", "@#148;", "&rdquo;", "Right double quotation mark", "4", "08"},
                                        {"149", "95", "•", "@#149;", "&bull;", "Bullet", "3", "04"},
                                        {"150", "96", "–", "@#150;", "&ndash;", "En dash", "36", "24"},
                                        {"151", "97", "—", "@#151;", "&mdash;", "Em dash", "36", "24"},
                                        {"152", "98", "˜", "@#152;", "&tilde;", "Small tilde", "2345", "1E"},
                                        {"153", "99", "™", "@#153;", "&trade;", "Trade mark sign", "", "00"},
                                        {"154", "9A", "š", "@#154;", "&scaron;", "Latin small letter S with caron", "156", "31"},
                                        {"155", "9B", "›", "@#155;", "&rsaquo;", "Single right-pointing angle quotation mark", "345", "1C"},
                                        {"156", "9C", "œ", "@#156;", "&oelig;", "Latin small ligature oe", "", "00"},
                                        {"157", "9D", "", "@#157;", "", "", "", "00"},
                                        {"158", "9E", "ž", "@#158;", "", "Latin small letter z with caron", "2346", "2E"},
                                        {"159", "9F", "Ÿ", "@#159;", "&yuml;", "Latin capital letter Y with diaeresis", "", "00"},
                                        {"160", "A0", "", "@#160;", "&nbsp;", "Non-breaking space", "", "00"},
                                        {"161", "A1", "¡", "@#161;", "&iexcl;", "Inverted exclamation mark", "235", "16"},
                                        {"162", "A2", "¢", "@#162;", "&cent;", "Cent sign", "", "00"},
                                        {"163", "A3", "£", "@#163;", "&pound;", "Poung sign", "456", "38"},
                                        {"164", "A4", "¤", "@#164;", "&curren;", "Currency sign", "", "00"},
                                        {"165", "A5", "¥", "@#165;", "&yen;", "Yen sign", "", "00"},
                                        {"166", "A6", "¦", "@#166;", "&brvbar;", "Pipe, broken vertical bar", "34", "0C"},
                                        {"167", "A7", "§", "@#167;", "&sect;", "Section sign", "346", "2C"},
                                        {"168", "A8", "¨", "@#168;", "&uml;", "Spacing diaeresis - umlaut", "", "00"},
                                        {"169", "A9", "©", "@#169;", "&copy;", "Copyright sign", "", "00"},
                                        {"170", "AA", "ª", "@#170;", "&ordf;", "Feminine ordinal indicator", "", "00"},
                                        {"171", "AB", "«", "@#171;", "&laquo;", "Left double angle quotes", "236", "26"},
                                        {"172", "AC", "¬", "@#172;", "&not;", "Not sign", "", "00"},
                                        {"173", "AD", "­­­­", "@#173;", "&shy;", "Soft hyphen", "", "00"},
                                        {"174", "AE", "­®", "@#174;", "&reg;", "Registered trade mark sign", "", "00"},
                                        {"175", "AF", "¯", "@#175;", "&macr;", "Spacing macron - overline", "", "00"},
                                        {"176", "B0", "°", "@#176;", "&deg;", "Degree sign", "356", "34"},
                                        {"177", "B1", "±", "@#177;", "&plusmn;", "Plus-or-minus sign", "", "00"},
                                        {"178", "B2", "²", "@#178;", "&sup2;", "Superscript two - squared", "", "00"},
                                        {"179", "B3", "³", "@#179;", "&sup3;", "Superscript three - cubed", "", "00"},
                                        {"180", "B4", "´", "@#180;", "&acute;", "Acute accent", "", "00"},
                                        {"181", "B5", "µ", "@#181;", "&micro;", "Micro sign", "", "00"},
                                        {"182", "B6", "¶", "@#182;", "&para;", "Pilcrow sign - paragraph sign", "", "00"},
                                        {"183", "B7", "·", "@#183;", "&middot;", "Middle dot - Georgian comma", "3", "04"},
                                        {"184", "B8", "¸", "@#184;", "&cedil;", "Spacing cedilla", "", "00"},
                                        {"185", "B9", "¹", "@#185;", "&sup1;", "Superscript one", "", "00"},
                                        {"186", "BA", "º", "@#186;", "&ordm;", "Masculine ordinal indicator", "", "00"},
                                        {"187", "BB", "»", "@#187;", "&raquo;", "Right double angle quotes", "356", "34"},
                                        {"188", "BC", "¼", "@#188;", "&frac14;", "Fraction one quarter", "356", "34"},
                                        {"189", "BD", "½", "@#189;", "&frac12;", "Fraction one half", "", "00"},
                                        {"190", "BE", "¾", "@#190;", "&frac34;", "Fraction three quarters", "", "00"},
                                        {"191", "BF", "¿", "@#191;", "&iquest;", "Inverted question mark", "26", "22"},
                                        {"192", "C0", "À", "@#192;", "&Agrave;", "Latin capital letter A with grave", "12356", "37"},
                                        {"193", "C1", "Á", "@#193;", "&Aacute;", "Latin capital letter A with acute", "12356", "37"},
                                        {"194", "C2", "Â", "@#194;", "&Acirc;", "Latin capital letter A with circumflex", "16", "21"},
                                        {"195", "C3", "Ã", "@#195;", "&Atilde;", "Latin capital letter A with tilde", "", "00"},
                                        {"196", "C4", "Ä", "@#196;", "&Auml;", "Latin capital letter A with diaeresis", "345", "1C"},
                                        {"197", "C5", "Å", "@#197;", "&Aring;", "Latin capital letter A with ring above", "", "00"},
                                        {"198", "C6", "Æ", "@#198;", "&AElig;", "Latin capital letter AE", "", "00"},
                                        {"199", "C7", "Ç", "@#199;", "&Ccedil;", "Latin capital letter C with cedilla", "12346", "2F"},
                                        {"200", "C8", "È", "@#200;", "&Egrave;", "Latin capital letter E with grave", "2346", "2E"},
                                        {"201", "C9", "É", "@#201;", "&Eacute;", "Latin capital letter E with acute", "123456", "3F"},
                                        {"202", "CA", "Ê", "@#202;", "&Ecirc;", "Latin capital letter E with circumflex", "126", "23"},
                                        {"203", "CB", "Ë", "@#203;", "&Euml;", "Latin capital letter E with diaeresis", "1246", "2B"},
                                        {"204", "CC", "Ì", "@#204;", "&Igrave;", "Latin capital letter I with grave", "34", "0C"},
                                        {"205", "CD", "Í", "@#205;", "&Iacute;", "Latin capital letter I with acute", "34", "0C"},
                                        {"206", "CE", "Î", "@#206;", "&Icirc;", "Latin capital letter I with circumflex", "146", "29"},
                                        {"207", "CF", "Ï", "@#207;", "&Iuml;", "Latin capital letter I with diaeresis", "12456", "3B"},
                                        {"208", "D0", "Ð", "@#208;", "&ETH;", "Latin capital letter ETH", "1456", "39"},
                                        {"209", "D1", "Ñ", "@#209;", "&Ntilde;", "Latin capital letter N with tilde", "12456", "3B"},
                                        {"210", "D2", "Ò", "@#210;", "&Ograve;", "Latin capital letter O with grave", "346", "2C"},
                                        {"211", "D3", "Ó", "@#211;", "&Oacute;", "Latin capital letter O with acute", "346", "2C"},
                                        {"212", "D4", "Ô", "@#212;", "&Ocirc;", "Latin capital letter O with circumflex", "1456", "39"},
                                        {"213", "D5", "Õ", "@#213;", "&Otilde;", "Latin capital letter O with tilde", "", "00"},
                                        {"214", "D6", "Ö", "@#214;", "&Ouml;", "Latin capital letter O with diaeresis", "246", "2A"},
                                        {"215", "D7", "×", "@#215;", "&times;", "Multiplication sign", "", "00"},
                                        {"216", "D8", "Ø", "@#216;", "&Oslash;", "Latin capital letter O with slash", "", "00"},
                                        {"217", "D9", "Ù", "@#217;", "&Ugrave;", "Latin capital letter U with grave", "23456", "3E"},
                                        {"218", "DA", "Ú", "@#218;", "&Uacute;", "Latin capital letter U with acute", "23456", "3E"},
                                        {"219", "DB", "Û", "@#219;", "&Ucirc;", "Latin capital letter U with circumflex", "156", "31"},
                                        {"220", "DC", "Ü", "@#220;", "&Uuml;", "Latin capital letter U with diaeresis", "1256", "33"},
                                        {"221", "DD", "Ý", "@#221;", "&Yacute;", "Latin capital letter Y with acute", "", "00"},
                                        {"222", "DE", "Þ", "@#222;", "&THORN;", "Latin capital letter THORN", "", "00"},
                                        {"223", "DF", "ß", "@#223;", "&szlig;", "Latin small letter sharp s - ess-zed", "", "00"},
                                        {"224", "E0", "à", "@#224;", "&agrave;", "Latin small letter a with grave", "12356", "37"},
                                        {"225", "E1", "á", "@#225;", "&aacute;", "Latin small letter a with acute", "12356", "37"},
                                        {"226", "E2", "â", "@#226;", "&acirc;", "Latin small letter a with circumflex", "16", "21"},
                                        {"227", "E3", "ã", "@#227;", "&atilde;", "Latin small letter a with tilde", "", "00"},
                                        {"228", "E4", "ä", "@#228;", "&auml;", "Latin small letter a with diaeresis", "345", "1C"},
                                        {"229", "E5", "å", "@#229;", "&aring;", "Latin small letter a with ring above", "", "00"},
                                        {"230", "E6", "æ", "@#230;", "&aelig;", "Latin small letter ae", "", "00"},
                                        {"231", "E7", "ç", "@#231;", "&ccedil;", "Latin small letter c with cedilla", "12346", "2F"},
                                        {"232", "E8", "è", "@#232;", "&egrave;", "Latin small letter e with grave", "2346", "2E"},
                                        {"233", "E9", "é", "@#233;", "&eacute;", "Latin small letter e with acute", "123456", "3F"},
                                        {"234", "EA", "ê", "@#234;", "&ecirc;", "Latin small letter e with circumflex", "126", "23"},
                                        {"235", "EB", "ë", "@#235;", "&euml;", "Latin small letter e with diaeresis", "1246", "2B"},
                                        {"236", "EC", "ì", "@#236;", "&igrave;", "Latin small letter i with grave", "34", "0C"},
                                        {"237", "ED", "í", "@#237;", "&iacute;", "Latin small letter i with acute", "34", "0C"},
                                        {"238", "EE", "î", "@#238;", "&icirc;", "Latin small letter i with circumflex", "146", "29"},
                                        {"239", "EF", "ï", "@#239;", "&iuml;", "Latin small letter i with diaeresis", "12456", "3B"},
                                        {"240", "F0", "ð", "@#240;", "&eth;", "Latin small letter eth", "1456", "39"},
                                        {"241", "F1", "ñ", "@#241;", "&ntilde;", "Latin small letter n with tilde", "12456", "3B"},
                                        {"242", "F2", "ò", "@#242;", "&ograve;", "Latin small letter o with grave", "346", "2C"},
                                        {"243", "F3", "ó", "@#243;", "&oacute;", "Latin small letter o with acute", "346", "2C"},
                                        {"244", "F4", "ô", "@#244;", "&ocirc;", "Latin small letter o with circumflex", "1456", "39"},
                                        {"245", "F5", "õ", "@#245;", "&otilde;", "Latin small letter o with tilde", "", "00"},
                                        {"246", "F6", "ö", "@#246;", "&ouml;", "Latin small letter o with diaeresis", "246", "2A"},
                                        {"247", "F7", "÷", "@#247;", "&divide;", "Division sign", "", "00"},
                                        {"248", "F8", "ø", "@#248;", "&oslash;", "Latin small letter o with slash", "", "00"},
                                        {"249", "F9", "ù", "@#249;", "&ugrave;", "Latin small letter u with grave", "23456", "3E"},
                                        {"250", "FA", "ú", "@#250;", "&uacute;", "Latin small letter u with acute", "23456", "3E"},
                                        {"251", "FB", "û", "@#251;", "&ucirc;", "Latin small letter u with circumflex", "156", "31"},
                                        {"252", "FC", "ü", "@#252;", "&uuml;", "Latin small letter u with diaeresis", "1256", "33"},
                                        {"253", "FD", "ý", "@#253;", "&yacute;", "Latin small letter y with acute", "", "00"},
                                        {"254", "FE", "þ", "@#254;", "&thorn;", "Latin small letter thorn", "", "00"},
                                        {"255", "FF", "ÿ", "@#255;", "&yuml;", "Latin small letter y with diaeresis", "", "00"}
                                   }

#End Region

    ''' <summary>
    ''' Scratch file that every print job is written to before it is sent. Each CreaFileRaw writer
    ''' deletes and recreates it, so only the latest job is kept. The path is built when the
    ''' module's fields are initialised, so a later change to CARTELLA_IMPOSTAZIONI does not move
    ''' it.
    ''' </summary>
    Private sNomeFileTmpBraille As String = System.IO.Path.Combine(CARTELLA_IMPOSTAZIONI, "tmpBraille.txt")

    ''' <summary>
    ''' Shows one message box per table row, with all eight columns joined by spaces, so 256 boxes
    ''' in a row.
    ''' </summary>
    Sub StampaTuttiICaratteri()
        ' Length of a two-dimensional array counts every element: 256 rows × 8 columns = 2048, and
        ' 2048 / 8 - 1 = 255 is the last row index. The bound is right only while each row keeps
        ' exactly eight columns. The / operator gives a Double, which the For bound accepts.
        For i As Integer = 0 To BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009.Length / 8 - 1
            MsgBox(BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 0) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 1) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 2) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 3) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 4) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 5) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 6) & " " &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 7))
        Next
    End Sub

    ''' <summary>
    ''' Adds one tab-separated line per table row to CaratteriStampaBraille.txt in the settings
    ''' folder: the decimal code, the dot positions in brackets, the character after a #, and the
    ''' description.
    ''' </summary>
    Sub CreaFileDiTestoConICaratteri()
        Dim fileName As String = CARTELLA_IMPOSTAZIONI & "\CaratteriStampaBraille.txt"

        'Write to a text file.
        Try
            ' The True argument opens the file in append mode, so running this Sub twice leaves
            ' two copies of the table in the file.
            Dim sw As StreamWriter = New StreamWriter(fileName, True)

            Dim sS As String = ""
            Dim sChar As String = ""
            For i As Integer = 0 To BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009.Length / 8 - 1
                ' Rows with no dot pattern get a leading # so they stand apart. Row 33 gives "33
                ' [235] #! Exclamation mark", and row 0 gives "#0 [] #NUL Null char" (tabs shown
                ' here as spaces).
                If BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 6) = "" Then
                    sS = "#" & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 0) & vbTab &
                   "[" & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 6) & "]" &
                   vbTab & "#" & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 2) & vbTab &
                   BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 5)
                Else
                    sS = BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 0) & vbTab &
                      "[" & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 6) & "]" &
                      vbTab & "#" & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 2) & vbTab &
                      BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 5)
                End If
                sw.WriteLine(sS)
            Next

            ' Any exception in the Try falls into the empty Catch below, so this Sub gives the
            ' caller no sign of failure.
            sw.Close()
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the raw job for the printer type that StampaTestoInBraille routes here. It first
    ''' writes a header of escape sequences, assembled as hex text and then turned into bytes, and
    ''' then every BraillePattern line. On any exception it closes the writer and returns False, and
    ''' the partly written file stays on disk.
    ''' </summary>
    Function CreaFileRawEmBraille(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            ' The old file is deleted first because FileMode.CreateNew throws when the file
            ' already exists.
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.Write)
            bw = New BinaryWriter(fs)

            Dim i As Integer = 0

            ' The header is built as two-digit hex tokens separated by single spaces and converted
            ' token by token further down. Every token added here must therefore be valid hex,
            ' with exactly one space between tokens.
            Dim sComando As String = ""
            sComando += "1B 41 45"
            sComando += " 1B 4C 45"
            ' The page width in inches becomes one code byte. Under the printer type routed here
            ' the mapping is 0x40 + 2 × inches, so 9 inches gives "52" and the sequence 1B 53 52.
            ' A width outside the half-inch table gives an empty token, which leaves two spaces
            ' side by side. The empty piece then fails hex conversion, and the method returns
            ' False.
            Dim sSupportString As String = GetConversionPollici2SequenzaEscapeNumber(giLarghezzaFoglioStampaBrailleInPollici)
            sComando += " 1B 53 " & sSupportString

            sSupportString = GetConversionPollici2SequenzaEscapeNumber(giLunghezzaFoglioStampaBrailleInPollici)
            sComando += " 1B 54 " & sSupportString

            ' Lines per page map to 0x40 + n, so the default 22 gives "56" and the sequence 1B 51
            ' 56. A count outside 1 to 42 gives an empty token, and the job fails the same way.
            sSupportString = GetConversionIntegerNumber2SequenzaEscapeNumber(ginRighePerPaginaStampaBraille)
            sComando += " 1B 51 " & sSupportString

            ' Adds one 1B 2B group per table row, 256 in all. Each group carries the row's own
            ' code from column 1 and then the dot byte from column 7, in which dot n sets bit n−1.
            ' For "!", with dots 235, that is 2 + 4 + 16 = 0x16, so the group is 1B 2B 21 16. Rows
            ' with no dots send 00.
            For i = 0 To BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009.Length / 8 - 1
                sComando &= " 1B 2B " & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 1) & " "
                sComando &= BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 7)
            Next


            ' Removing leading blanks keeps Split from producing an empty first token.
            sComando = LTrim(sComando)
            Dim ssCodici As String() = sComando.Split(" ")
            Dim sCodice As String
            For Each sCodice In ssCodici
                ' Convert.ToByte with base 16 turns each token into one byte. A token that is
                ' empty or not hex throws, and the Catch turns that into False.
                Dim bCodice As Byte = System.Convert.ToByte(sCodice, 16)
                bw.Write(bCodice)
            Next

            Dim iPagine As Integer = 0
            Dim iRighe As Integer = 0

            ' Each line is written at the length Encoding.Default.GetBytes returns for it, with no
            ' padding or cutting to ginCarPerRigaStampaBraille. An empty line writes no text, only
            ' the CR LF.
            For i = 0 To BraillePattern.Length - 1
                Dim btText(ginCarPerRigaStampaBraille - 1) As Byte
                btText = System.Text.Encoding.Default.GetBytes(BraillePattern(i))
                If btText.Length > 0 Then
                    bw.Write(btText)
                End If

                ' CR then LF ends every line, the last one included.
                Dim bCR As Byte = &HD
                bw.Write(bCR)
                Dim bLF As Byte = &HA
                bw.Write(bLF)
                ' A form feed follows each full page of ginRighePerPaginaStampaBraille lines,
                ' except after the last counted page. With 22 rows and 2 pages, an FF is written
                ' after line index 21 and iPagine becomes 1. After index 43, iPagine is not below
                ' 1, so the job ends without a trailing FF. Lines beyond pages × rows still print
                ' but get no further form feeds.
                If iRighe = ginRighePerPaginaStampaBraille - 1 Then
                    If iPagine < (ginPagineTotaliStampaBraille - 1) Then
                        Dim bFF As Byte = CODE_FF
                        bw.Write(bFF)
                        iPagine += 1
                    End If
                    iRighe = 0
                Else
                    iRighe += 1
                End If
            Next

            ' Closing the BinaryWriter also closes the FileStream it wraps, which releases the
            ' file before StampaTestoInBraille sends it.
            bw.Close()
            Return True
        Catch e As Exception

            If bw IsNot Nothing Then
                bw.Close()
            End If
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Follows the same layout as CreaFileRawEmBraille, but its header has no sheet-size or
    ''' line-count settings: it is one fixed opening sequence followed by character redefinitions
    ''' for the upper half of the table.
    ''' </summary>
    Function CreaFileRawEnablingTechnologiesROMEO(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.Write)
            bw = New BinaryWriter(fs)

            Dim i As Integer = 0

            Dim sComando As String = ""
            ' The page globals are used in this writer only to place form feeds, not to build the
            ' header.
            sComando += "1B 41 45 47"

            ' The loop starts at row 128, so only codes 0x80 to 0xFF get a 1B 2B group, 128 groups
            ' in all; codes below 0x80 get none.
            For i = 128 To BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009.Length / 8 - 1
                sComando &= " 1B 2B " & BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 1) & " "
                sComando &= BrailleLetterarioCartaceo_6Punti_ITA_1998_rev_2009(i, 7)
            Next

            ' The header goes through the same hex-token-to-byte conversion as in
            ' CreaFileRawEmBraille.
            sComando = LTrim(sComando)
            Dim ssCodici As String() = sComando.Split(" ")
            Dim sCodice As String
            For Each sCodice In ssCodici
                Dim bCodice As Byte = System.Convert.ToByte(sCodice, 16)
                bw.Write(bCodice)
            Next

            Dim iPagine As Integer = 0
            Dim iRighe As Integer = 0

            ' The line and page loop matches CreaFileRawEmBraille: CR LF after each line, and FF
            ' after each full page except the last counted one.
            For i = 0 To BraillePattern.Length - 1
                Dim btText(ginCarPerRigaStampaBraille - 1) As Byte
                btText = System.Text.Encoding.Default.GetBytes(BraillePattern(i))
                If btText.Length > 0 Then
                    bw.Write(btText)
                End If

                Dim bCR As Byte = &HD
                bw.Write(bCR)
                Dim bLF As Byte = &HA
                bw.Write(bLF)
                If iRighe = ginRighePerPaginaStampaBraille - 1 Then
                    If iPagine < (ginPagineTotaliStampaBraille - 1) Then
                        Dim bFF As Byte = CODE_FF
                        bw.Write(bFF)
                        iPagine += 1
                    End If
                    iRighe = 0
                Else
                    iRighe += 1
                End If
            Next

            bw.Close()
            Return True
        Catch e As Exception

            If bw IsNot Nothing Then
                bw.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a job that alternates, page by page, an ink block drawn from InkPattern and a braille
    ''' block from BraillePattern, and ends with CODE_ETX. Both arrays are read through running
    ''' counters, so each needs at least ginPagineTotaliStampaBraille ×
    ''' ginRighePerPaginaStampaBraille entries. With fewer, an index error is raised, which the
    ''' Catch shows in a message box before returning False.
    ''' </summary>
    Function CreaFileRawGeminiSuper(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.Write)
            bw = New BinaryWriter(fs)

            Dim sComando As String = ""
            ' Under the printer type routed here, sizes map to 10 × inches in hex, so 12 gives
            ' 0x78. Only 8 to 14 inches are covered; any other size gives an empty token, and the
            ' job fails at hex conversion.
            Dim sLarghezza As String = GetConversionPollici2SequenzaEscapeNumber(giLarghezzaFoglioStampaBrailleInPollici)
            Dim sLunghezza As String = GetConversionPollici2SequenzaEscapeNumber(giLunghezzaFoglioStampaBrailleInPollici)
            ' The two fixed headers differ in their second byte and in a trailing 1B 1B 44 for
            ' double-size ink. In both, the width code goes after 1B 1B 48 and the length code
            ' after 1B 1B 56.
            If bGeminiSuperInkDoubleSize Then
                sComando = "01 21 00 1B 1B 43 20 1B 1B 48 " & sLarghezza &
                           " 1B 1B 56 " & sLunghezza & " 1B 1B 49 02 1B 1B 42 02 1B 1B 4D 02 1B 1B 44 1B 1B 58 1B 1B 44"
            Else
                sComando = "01 1E 00 1B 1B 43 20 1B 1B 48 " & sLarghezza &
                           " 1B 1B 56 " & sLunghezza & " 1B 1B 49 02 1B 1B 42 02 1B 1B 4D 02 1B 1B 44 1B 1B 58"
            End If

            Dim s As String
            ' Splitting is on single spaces; the header has no doubled spaces unless a size code
            ' came back empty.
            Dim ssCodici As String() = sComando.Split(" ")
            For Each s In ssCodici
                Dim bCodice As Byte = System.Convert.ToByte(s, 16)
                bw.Write(bCodice)
            Next

            Dim iPagine As Integer = 0
            ' The outer loop runs exactly once (0 To 0), so a single copy is produced.
            For copy As Integer = 0 To 0

                Dim iRighe As Integer = 0
                Dim iLine As Integer = 0
                ' Each page writes an ink block, opened by 02 00 and a count byte, then a braille
                ' block, opened by 02 01 and a count byte. iLine and iRighe keep counting across
                ' pages instead of restarting.
                For k As Integer = 0 To ginPagineTotaliStampaBraille - 1
                    Dim b1 As Byte = 2
                    bw.Write(b1)
                    Dim b2 As Byte = 0
                    bw.Write(b2)
                    Dim b3 As Byte
                    ' In double size, each text line is drawn as two 24-pixel strips, upper and
                    ' lower, so the count is twice the lines: 22 lines give 44. Assigning a value
                    ' over 255 to a Byte throws OverflowException, which the Catch handles.
                    If bGeminiSuperInkDoubleSize Then
                        b3 = ginRighePerPaginaStampaBraille * 2
                    Else
                        b3 = ginRighePerPaginaStampaBraille
                    End If

                    bw.Write(b3)
                    ' iLine moves on once per text line whatever the size, so both halves of a
                    ' double-size line come from the same InkPattern entry.
                    For l As Integer = 0 To ginRighePerPaginaStampaBraille - 1
                        Dim bDots As Byte()
                        If bGeminiSuperInkDoubleSize Then
                            bDots = ConvertStringToInkPatternDoubleSizeUP(InkPattern(iLine))
                            ' A Nothing or empty result writes no bytes for that strip.
                            If bDots IsNot Nothing Then
                                If bDots.Length > 0 Then
                                    bw.Write(bDots)
                                End If
                            End If

                            bDots = ConvertStringToInkPatternDoubleSizeDOWN(InkPattern(iLine))
                            If bDots IsNot Nothing Then
                                If bDots.Length > 0 Then
                                    bw.Write(bDots)
                                End If
                            End If
                        Else
                            bDots = ConvertStringToInkPatternNormal(InkPattern(iLine))
                            If bDots IsNot Nothing Then
                                If bDots.Length > 0 Then
                                    bw.Write(bDots)
                                End If
                            End If
                        End If

                        iLine += 1
                    Next

                    ' b1 still holds 2, so the braille block opens with 02 01 followed by the line
                    ' count. That count stays single even in double size.
                    bw.Write(b1)
                    b2 = 1
                    bw.Write(b2)
                    Dim b4 As Byte = ginRighePerPaginaStampaBraille
                    bw.Write(b4)
                    For l As Integer = 0 To ginRighePerPaginaStampaBraille - 1
                        ' Each braille line is preceded by its length plus 2, the 2 covering the
                        ' CR LF that follow, so a 32-character line gives 34. The length is
                        ' counted in characters of the string, not in encoded bytes.
                        Dim bb As Byte = BraillePattern(iRighe).Length
                        bb += 2
                        bw.Write(bb)
                        Dim btText(ginCarPerRigaStampaBraille - 1) As Byte
                        btText = System.Text.Encoding.Default.GetBytes(BraillePattern(iRighe))
                        If btText.Length > 0 Then
                            bw.Write(btText)
                        End If
                        Dim bCR As Byte = &HD
                        bw.Write(bCR)
                        Dim bLF As Byte = &HA
                        bw.Write(bLF)
                        iRighe += 1
                    Next

                    ' Form feeds go only between pages, never after the last one; CODE_ETX then
                    ' closes the job.
                    If k < ginPagineTotaliStampaBraille - 1 Then
                        Dim bFF As Byte = CODE_FF
                        bw.Write(bFF)
                        iPagine += 1
                    End If
                Next
            Next

            Dim bEOF As Byte = CODE_ETX
            bw.Write(bEOF)

            bw.Close()
            Return True
        Catch e As Exception

            If bw IsNot Nothing Then
                bw.Close()
            End If
            ' Unlike the other writers, this one also shows the error message and stack trace to
            ' the user before returning False.
            MsgBox("Errore " & e.Message & " " & e.StackTrace.ToString())
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Keeps sentence-ending periods and turns every other period into an apostrophe. Listed
    ''' abbreviations followed by a space, or ending the string, get apostrophes first. Periods at
    ''' the end of the string or before a space are then shielded, and the rest are replaced. For
    ''' example, "v. pag 3.5 fine." becomes "v' pag 3'5 fine.".
    ''' </summary>
    Function ConvertiPuntiNONFermiInApostrofi(s As String) As String
        Dim sAbbreviazioni As String() = {"a.c.", "ad es.", "all.", "arch.", "avv.", "bcc.", "c.a.", "c.a.p.", "c/c banc.", "c/c post.", "c.c.p.", "c.m.", "c.p.", "corr.", "c.s.", "c.v.", "dott.", "dr.", "ecc.", "egr.", "e.p.c.", "fatt.", "geom.", "gg.", "g.", "id.", "ing.", "int.", "lett.", "mons.", "n.b.", "n.", "ogg.", "on.", "p.", "pag.", "pp.", "p.c.", "p.c.c.", "p.es.", "p.f.", "p.r.", "p.s.", "p.v.", "p.t.", "prof.", "r.", "racc.", "rag.", "rev.", "ric.", "rif.", "rp.", "rsvp.", "s.a.", "s.b.f.", "seg.", "sgg.", "ss.", "sig.", "sigg.", "s.n.c.", "s.p.a.", "spett.", "s.p.m.", "s.r.l.", "tel.", "u.s.", "v.", "v.p.", "v.r.", "v.s.", "cav.", "l.", "cc.", "soc.", "s.a.s", "art.", "es."}

        ' The space added at the end lets an abbreviation at the very end match like one followed
        ' by a space; it is taken off again after the loop.
        Dim rr As String = s & " "
        For Each sAbbreviazione As String In sAbbreviazioni
            ' Matching needs no letter right before the abbreviation, and the list is applied in
            ' order. An abbreviation that contains a shorter one must stay ahead of it: "c.a.p."
            ' is handled before "p.", otherwise "p. " would turn its tail into "p' " first.
            rr = SostituisciAbbreviazioneSeguitaDaSpazio(rr, sAbbreviazione)
        Next
        ' Drops the space added before the loop, so an empty input comes back empty.
        rr = rr.Substring(0, rr.Length - 1)

        ' Chr(27) is a temporary marker for periods that must stay: the final one and every one
        ' followed by a space. Input that already contains Chr(27) comes out with a period in its
        ' place.
        If rr.EndsWith(".") Then
            rr = rr.Substring(0, rr.Length - 1) & Chr(27)
        End If
        rr = rr.Replace(". ", Chr(27) & " ")
        ' Every period still unmarked sits inside a word or number, as in "3.5", and becomes an
        ' apostrophe.
        rr = rr.Replace(".", "'")
        rr = rr.Replace(Chr(27), ".")

        Return rr
    End Function

    ''' <summary>
    ''' Replaces each occurrence of sAbbreviazione followed by a space with the same text, its
    ''' periods turned into apostrophes. Occurrences right after a letter are skipped, so "p. "
    ''' inside "cap. " stays as it is, while "p. " after a space becomes "p' ".
    ''' </summary>
    Private Function SostituisciAbbreviazioneSeguitaDaSpazio(rr As String, sAbbreviazione As String) As String
        Dim sCerca As String = sAbbreviazione & " "
        Dim sNuova As String = sAbbreviazione.Replace(".", "'") & " "
        Dim iPos As Integer = rr.IndexOf(sCerca, StringComparison.Ordinal)
        ' The replacement has the same length as the match and contains no period. Positions after
        ' iPos therefore stay valid, and a replaced spot can never match again. The search resumes
        ' one character further on to find later matches.
        While iPos >= 0
            If iPos = 0 OrElse Not Char.IsLetter(rr(iPos - 1)) Then
                rr = rr.Substring(0, iPos) & sNuova & rr.Substring(iPos + sCerca.Length)
            End If
            iPos = rr.IndexOf(sCerca, iPos + 1, StringComparison.Ordinal)
        End While
        Return rr
    End Function


    ''' <summary>
    ''' Loads a fixed 22-line sample into both BraillePattern and InkPattern, sizing each to indexes
    ''' 0–21 with ReDim Preserve. The braille lines carry $ and # markers that the ink lines lack.
    ''' With one page of 22 rows, this exactly fills what CreaFileRawGeminiSuper reads.
    ''' </summary>
    Public Sub TeamYou2()
        ReDim Preserve BraillePattern(21)
        BraillePattern(0) = "                                "
        BraillePattern(1) = "                                "
        BraillePattern(2) = "$Gentile cliente,               "
        BraillePattern(3) = "come richiesto ti inviamo il    "
        BraillePattern(4) = "$Token audio in grado di        "
        BraillePattern(5) = "vocalizzare le password usa e   "
        BraillePattern(6) = "getta necessarie per utilizzare "
        BraillePattern(7) = "i canali online.                "
        BraillePattern(8) = "In particolare il $Token audio è"
        BraillePattern(9) = "obbligatorio per installare     "
        BraillePattern(10) = "$Youapp, l'applicazione per     "
        BraillePattern(11) = "smartphone e tablet scaricabile "
        BraillePattern(12) = "da $Appstore ed ottimizzata per "
        BraillePattern(13) = "l'uso da parte di ipovedenti e  "
        BraillePattern(14) = "non vedenti.                    "
        BraillePattern(15) = "$Per contattare l'assistenza:   "
        BraillePattern(16) = "- dall'$Italia #800 #123 #456   "
        BraillePattern(17) = "- dall'estero +#39 #012 #3456789"
        BraillePattern(18) = "assistenza@banca-esempio.example"
        BraillePattern(19) = "                                "
        BraillePattern(20) = "$Cordiali saluti.               "
        BraillePattern(21) = "                                "

        ReDim Preserve InkPattern(21)
        InkPattern(0) = "                                "
        InkPattern(1) = "                                "
        InkPattern(2) = "Gentile cliente,                "
        InkPattern(3) = "come richiesto ti inviamo il    "
        InkPattern(4) = "Token audio in grado di         "
        InkPattern(5) = "vocalizzare le password usa e   "
        InkPattern(6) = "getta necessarie per utilizzare "
        InkPattern(7) = "i canali online.                "
        InkPattern(8) = "In particolare il Token audio è "
        InkPattern(9) = "obbligatorio per installare     "
        InkPattern(10) = "Youapp, l'applicazione per      "
        InkPattern(11) = "smartphone e tablet scaricabile "
        InkPattern(12) = "da Appstore ed ottimizzata per  "
        InkPattern(13) = "l'uso da parte di ipovedenti e  "
        InkPattern(14) = "non vedenti.                    "
        InkPattern(15) = "Per contattare l'assistenza:    "
        InkPattern(16) = "* dall'Italia 800 123 456       "
        InkPattern(17) = "* dall'estero +39 012 3456789   "
        InkPattern(18) = "assistenza@banca-esempio.example"
        InkPattern(19) = "                                "
        InkPattern(20) = "Cordiali saluti.               "
        InkPattern(21) = "                                "

        ' Upper-casing runs after all lines are set, so it covers all 22 ink lines. BraillePattern
        ' keeps its mixed case until a ConvertBraillePattern routine lower-cases it.
        For i As Integer = 0 To InkPattern.Length - 1
            Dim sT As String = InkPattern(i)
            sT = sT.ToUpper()
            InkPattern(i) = sT
        Next
    End Sub

    ''' <summary>
    ''' Draws one line of text into a 1280 × 24 pixel bitmap and passes the bitmap, with the
    ''' measured text width, to InkjetLib.GetInkjetData. Any exception returns Nothing.
    ''' </summary>
    Private Function ConvertStringToInkPatternNormal(testo As String) As Byte()
        Try
            Dim WIDTH As Integer = 1280
            Using bmp As Bitmap = New Bitmap(WIDTH, 24), g As Graphics = Graphics.FromImage(bmp)

                ' A 24-pixel pen is centred on the rectangle's edges, so the top edge paints rows
                ' 0–11 and the bottom edge rows 12–23, filling the whole bitmap with white.
                Using penSfondo As Pen = New Pen(Color.White, 24)
                    g.DrawRectangle(penSfondo, 0, 0, WIDTH, 24)
                End Using

                Dim sizeTesto As SizeF
                ' The 26-pixel font is drawn at y = −5, shifting the text up 5 pixels; anything
                ' outside rows 0–23 is clipped by the bitmap.
                Using fontTesto As Font = New Font("Aerial", 26, FontStyle.Regular, GraphicsUnit.Pixel), brushTesto As Brush = New SolidBrush(Color.Black)
                    sizeTesto = g.MeasureString(testo, fontTesto)
                    g.DrawString(testo, fontTesto, brushTesto, 0, -5)
                End Using
                g.Dispose()

                ' sizeTesto.Width is measured at full width even when the text runs past the 1280
                ' pixels the bitmap keeps.
                Dim bResult() As Byte = InkjetLib.GetInkjetData(bmp, sizeTesto.Width, True)
                Return bResult
            End Using
        Catch e As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Draws the line in a 48-pixel font, twice the strip height, at y = 0, so the 24-pixel bitmap
    ''' holds the upper half of the glyphs. ConvertStringToInkPatternDoubleSizeDOWN draws the same
    ''' text at y = −24 for the lower half, and CreaFileRawGeminiSuper writes the two results one
    ''' after the other for each line.
    ''' </summary>
    Private Function ConvertStringToInkPatternDoubleSizeUP(testo As String) As Byte()
        Try
            Dim WIDTH As Integer = 1280
            Using bmp As Bitmap = New Bitmap(WIDTH, 24), g As Graphics = Graphics.FromImage(bmp)

                Using penSfondo As Pen = New Pen(Color.White, 24)
                    g.DrawRectangle(penSfondo, 0, 0, WIDTH, 24)
                End Using

                Dim sizeTesto As SizeF
                Using fontTesto As Font = New Font("Aerial", 48, FontStyle.Regular, GraphicsUnit.Pixel), brushTesto As Brush = New SolidBrush(Color.Black)
                    sizeTesto = g.MeasureString(testo, fontTesto)
                    g.DrawString(testo, fontTesto, brushTesto, 0, 0)
                End Using
                g.Dispose()

                ' The width passed is that of the whole 48-pixel text, the same value both halves
                ' receive.
                Dim bResult() As Byte = InkjetLib.GetInkjetData(bmp, sizeTesto.Width, True)
                Return bResult
            End Using
        Catch e As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lower half of a 48-pixel line: drawing at y = −24 moves glyph rows 24–47 into bitmap rows
    ''' 0–23.
    ''' </summary>
    Private Function ConvertStringToInkPatternDoubleSizeDOWN(testo As String) As Byte()
        Try
            Dim WIDTH As Integer = 1280
            Using bmp As Bitmap = New Bitmap(WIDTH, 24), g As Graphics = Graphics.FromImage(bmp)

                Using penSfondo As Pen = New Pen(Color.White, 24)
                    g.DrawRectangle(penSfondo, 0, 0, WIDTH, 24)
                End Using

                Dim sizeTesto As SizeF
                Using fontTesto As Font = New Font("Aerial", 48, FontStyle.Regular, GraphicsUnit.Pixel), brushTesto As Brush = New SolidBrush(Color.Black)
                    sizeTesto = g.MeasureString(testo, fontTesto)
                    g.DrawString(testo, fontTesto, brushTesto, 0, -24)
                End Using
                g.Dispose()

                Dim bResult() As Byte = InkjetLib.GetInkjetData(bmp, sizeTesto.Width, True)
                Return bResult
            End Using
        Catch e As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Writes only text: no header, just the BraillePattern lines with CR LF and the shared
    ''' form-feed rule. Any character conversion must already be applied to BraillePattern.
    ''' </summary>
    Function CreaFileRawMountbatten(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.Write)
            bw = New BinaryWriter(fs)

            Dim i As Integer = 0

            Dim iPagine As Integer = 0
            Dim iRighe As Integer = 0

            For i = 0 To BraillePattern.Length - 1
                Dim btText(ginCarPerRigaStampaBraille - 1) As Byte
                btText = System.Text.Encoding.Default.GetBytes(BraillePattern(i))
                If btText.Length > 0 Then
                    bw.Write(btText)
                End If

                Dim bCR As Byte = &HD
                bw.Write(bCR)
                Dim bLF As Byte = &HA
                bw.Write(bLF)
                If iRighe = ginRighePerPaginaStampaBraille - 1 Then
                    If iPagine < (ginPagineTotaliStampaBraille - 1) Then
                        Dim bFF As Byte = CODE_FF
                        bw.Write(bFF)
                        iPagine += 1
                    End If
                    iRighe = 0
                Else
                    iRighe += 1
                End If
            Next

            bw.Close()
            Return True
        Catch e As Exception

            If bw IsNot Nothing Then
                bw.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every BraillePattern line in place. It lower-cases the line, maps seven accented
    ''' letters to single characters in the 0x80–0x9F range through Chr, and then applies
    ''' ConvertiPuntiNONFermiInApostrofi.
    ''' </summary>
    Public Sub ConvertBraillePatternToItalianTableMountbatten()
        For i As Integer = 0 To BraillePattern.Length - 1
            Dim s As String = BraillePattern(i)
            ' Lower-casing comes first, so capital accented letters are caught by the lower-case
            ' replacements too: "È" becomes "è" and then Chr(&H8A).
            s = s.ToLower()
            s = s.Replace("ò", Chr(&H95))
            s = s.Replace("à", Chr(&H85))
            s = s.Replace("ù", Chr(&H97))
            s = s.Replace("è", Chr(&H8A))
            s = s.Replace("ì", Chr(&H8D))
            s = s.Replace("é", Chr(&H82))
            s = s.Replace("ç", Chr(&H87))
            s = ConvertiPuntiNONFermiInApostrofi(s)
            BraillePattern(i) = s
        Next
    End Sub

    ''' <summary>
    ''' Takes the same steps, in the same order, as ConvertBraillePatternToItalianTableMountbatten.
    ''' </summary>
    Public Sub ConvertBraillePatternToItalianTableGeneric()
        For i As Integer = 0 To BraillePattern.Length - 1
            Dim s As String = BraillePattern(i)
            s = s.ToLower()
            s = s.Replace("ò", Chr(&H95))
            s = s.Replace("à", Chr(&H85))
            s = s.Replace("ù", Chr(&H97))
            s = s.Replace("è", Chr(&H8A))
            s = s.Replace("ì", Chr(&H8D))
            s = s.Replace("é", Chr(&H82))
            s = s.Replace("ç", Chr(&H87))
            s = ConvertiPuntiNONFermiInApostrofi(s)
            BraillePattern(i) = s
        Next
    End Sub
    ''' <summary>
    ''' Only lower-cases the line and applies the period handling; accented letters are left as they
    ''' are.
    ''' </summary>
    Public Sub ConvertBraillePatternToItalianTableViewPlus()
        For i As Integer = 0 To BraillePattern.Length - 1
            Dim s As String = BraillePattern(i)
            s = s.ToLower()
            s = ConvertiPuntiNONFermiInApostrofi(s)
            BraillePattern(i) = s
        Next
    End Sub

    ''' <summary>
    ''' Remaps characters through a chain of Replace calls whose order matters. Digits become
    ''' letters first (1 → a … 0 → j); only then are punctuation marks mapped onto digits, so a
    ''' digit from "," → "1" is not turned back into "a". Likewise "(" → "7" runs before "à" → "(",
    ''' and ")" → "7" before "ù" → ")", so brackets produced late survive.
    ''' </summary>
    Public Sub ConvertBraillePatternToItalianTableIndex()
        For i As Integer = 0 To BraillePattern.Length - 1
            Dim s As String = BraillePattern(i)
            s = s.ToLower()
            s = s.Replace("0", "j")
            s = s.Replace("1", "a")
            s = s.Replace("2", "b")
            s = s.Replace("3", "c")
            s = s.Replace("4", "d")
            s = s.Replace("5", "e")
            s = s.Replace("6", "f")
            s = s.Replace("7", "g")
            s = s.Replace("8", "h")
            s = s.Replace("9", "i")
            s = s.Replace("{", "&")
            s = s.Replace("}", "y")
            s = s.Replace(",", "1")
            s = s.Replace(";", "2")
            s = s.Replace(":", "3")
            s = s.Replace("(", "7")
            s = s.Replace("?", "5")
            s = s.Replace("!", "6")
            s = s.Replace("+", "6")
            s = s.Replace("=", "7")
            s = s.Replace("*", "8")
            s = s.Replace(")", "7")
            s = s.Replace("à", "(")
            s = s.Replace("ù", ")")
            s = s.Replace("[", "(")
            s = s.Replace("]", ")")
            s = s.Replace("è", "!")
            s = s.Replace("é", "=")
            s = s.Replace("ì", "/")
            s = s.Replace("ò", "+")
            ' "%" → "=" comes after "=" → "7", so "%" ends as "=". "«" and "»" become "8" and "0",
            ' which stay digits because the digit step has already run.
            s = s.Replace("%", "=")
            s = s.Replace("€", "e")
            s = s.Replace("«", "8")
            s = s.Replace("»", "0")
            ' Period handling runs before "." → "4", so abbreviation periods are already
            ' apostrophes and only kept full stops become "4". "$" → "." runs last so its periods
            ' escape the "4" step. For example, "1,5." becomes "a,e.", then "a1e.", then "a1e4".
            s = ConvertiPuntiNONFermiInApostrofi(s)
            s = s.Replace(".", "4")
            s = s.Replace("$", ".")

            BraillePattern(i) = s
        Next
    End Sub
    ''' <summary>
    ''' Runs the same chain as ConvertBraillePatternToItalianTableIndex; swapping any two steps
    ''' changes the output.
    ''' </summary>
    Public Sub ConvertBraillePatternToItalianTableGeminiSuper()
        For i As Integer = 0 To BraillePattern.Length - 1
            Dim s As String = BraillePattern(i)
            s = s.ToLower()
            s = s.Replace("0", "j")
            s = s.Replace("1", "a")
            s = s.Replace("2", "b")
            s = s.Replace("3", "c")
            s = s.Replace("4", "d")
            s = s.Replace("5", "e")
            s = s.Replace("6", "f")
            s = s.Replace("7", "g")
            s = s.Replace("8", "h")
            s = s.Replace("9", "i")
            s = s.Replace("{", "&")
            s = s.Replace("}", "y")
            s = s.Replace(",", "1")
            s = s.Replace(";", "2")
            s = s.Replace(":", "3")
            s = s.Replace("(", "7")
            s = s.Replace("?", "5")
            s = s.Replace("!", "6")
            s = s.Replace("+", "6")
            s = s.Replace("=", "7")
            s = s.Replace("*", "8")
            s = s.Replace(")", "7")
            s = s.Replace("à", "(")
            s = s.Replace("ù", ")")
            s = s.Replace("[", "(")
            s = s.Replace("]", ")")
            s = s.Replace("è", "!")
            s = s.Replace("é", "=")
            s = s.Replace("ì", "/")
            s = s.Replace("ò", "+")
            s = s.Replace("%", "=")
            s = s.Replace("€", "e")
            s = s.Replace("«", "8")
            s = s.Replace("»", "0")
            s = ConvertiPuntiNONFermiInApostrofi(s)
            s = s.Replace(".", "4")
            s = s.Replace("$", ".")
            BraillePattern(i) = s
        Next
    End Sub
    ''' <summary>
    ''' Gives the same text-only output as CreaFileRawMountbatten: no header, CR LF per line, and FF
    ''' after each full page except the last counted one.
    ''' </summary>
    Function CreaFileRawIndex(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.Write)
            bw = New BinaryWriter(fs)

            Dim i As Integer = 0

            Dim iPagine As Integer = 0
            Dim iRighe As Integer = 0

            For i = 0 To BraillePattern.Length - 1
                Dim btText(ginCarPerRigaStampaBraille - 1) As Byte
                btText = System.Text.Encoding.Default.GetBytes(BraillePattern(i))
                If btText.Length > 0 Then
                    bw.Write(btText)
                End If

                Dim bCR As Byte = &HD
                bw.Write(bCR)
                Dim bLF As Byte = &HA
                bw.Write(bLF)
                If iRighe = ginRighePerPaginaStampaBraille - 1 Then
                    If iPagine < (ginPagineTotaliStampaBraille - 1) Then
                        Dim bFF As Byte = CODE_FF
                        bw.Write(bFF)
                        iPagine += 1
                    End If
                    iRighe = 0
                Else
                    iRighe += 1
                End If
            Next

            bw.Close()
            Return True
        Catch e As Exception

            If bw IsNot Nothing Then
                bw.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serves two printer types in StampaTestoInBraille and writes only the lines, with the shared
    ''' page-break rule.
    ''' </summary>
    Function CreaFileRawGENERIC(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.Write)
            bw = New BinaryWriter(fs)

            Dim i As Integer = 0

            Dim iPagine As Integer = 0
            Dim iRighe As Integer = 0

            For i = 0 To BraillePattern.Length - 1
                Dim btText(ginCarPerRigaStampaBraille - 1) As Byte
                btText = System.Text.Encoding.Default.GetBytes(BraillePattern(i))
                If btText.Length > 0 Then
                    bw.Write(btText)
                End If

                Dim bCR As Byte = &HD
                bw.Write(bCR)
                Dim bLF As Byte = &HA
                bw.Write(bLF)
                If iRighe = ginRighePerPaginaStampaBraille - 1 Then
                    If iPagine < (ginPagineTotaliStampaBraille - 1) Then
                        Dim bFF As Byte = CODE_FF
                        bw.Write(bFF)
                        iPagine += 1
                    End If
                    iRighe = 0
                Else
                    iRighe += 1
                End If
            Next

            bw.Close()
            Return True
        Catch e As Exception

            If bw IsNot Nothing Then
                bw.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a sheet size in inches to one hex token, depending on gsTipoStampanteBraille. Any size
    ''' the chosen branch does not list, and every printer type without a branch, gives an empty
    ''' string, which callers splice into their header text.
    ''' </summary>
    Private Function GetConversionPollici2SequenzaEscapeNumber(n As Single) As String
        Select Case gsTipoStampanteBraille
            ' This branch covers 3 to 14 inches in half steps as 0x40 + 2 × inches: 3 gives 46 and
            ' 14 gives 5C.
            Case "ViewPlus"
                ' Exact equality on Single works because whole and half inches are exactly
                ' representable; a value such as 8.25 matches nothing.
                If n = 3 Then
                    Return "46"
                ElseIf n = 3.5 Then
                    Return "47"
                ElseIf n = 4 Then
                    Return "48"
                ElseIf n = 4.5 Then
                    Return "49"
                ElseIf n = 5 Then
                    Return "4A"
                ElseIf n = 5.5 Then
                    Return "4B"
                ElseIf n = 6 Then
                    Return "4C"
                ElseIf n = 6.5 Then
                    Return "4D"
                ElseIf n = 7 Then
                    Return "4E"
                ElseIf n = 7.5 Then
                    Return "4F"
                ElseIf n = 8 Then
                    Return "50"
                ElseIf n = 8.5 Then
                    Return "51"
                ElseIf n = 9 Then
                    Return "52"
                ElseIf n = 9.5 Then
                    Return "53"
                ElseIf n = 10 Then
                    Return "54"
                ElseIf n = 10.5 Then
                    Return "55"
                ElseIf n = 11 Then
                    Return "56"
                ElseIf n = 11.5 Then
                    Return "57"
                ElseIf n = 12 Then
                    Return "58"
                ElseIf n = 12.5 Then
                    Return "59"
                ElseIf n = 13 Then
                    Return "5A"
                ElseIf n = 13.5 Then
                    Return "5B"
                ElseIf n = 14 Then
                    Return "5C"
                End If
                Return ""
            ' This branch covers 8 to 14 inches as 10 × inches: 8.5 gives 0x55 and 14 gives 0x8C.
            Case "Nippon Lanvono Gemini Super"
                If n = 8 Then
                    Return "50"
                ElseIf n = 8.5 Then
                    Return "55"
                ElseIf n = 9 Then
                    Return "5A"
                ElseIf n = 9.5 Then
                    Return "5F"
                ElseIf n = 10 Then
                    Return "64"
                ElseIf n = 10.5 Then
                    Return "69"
                ElseIf n = 11 Then
                    Return "6E"
                ElseIf n = 11.5 Then
                    Return "73"
                ElseIf n = 12 Then
                    Return "78"
                ElseIf n = 12.5 Then
                    Return "7D"
                ElseIf n = 13 Then
                    Return "82"
                ElseIf n = 13.5 Then
                    Return "87"
                ElseIf n = 14 Then
                    Return "8C"
                End If
                Return ""
            ' These two types have no code and fall through to the final empty return.
            Case "Enabling technologies"
            Case "Generic"
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Maps 1 to 42 onto 0x41 to 0x6A, that is 0x40 + n, so 22 gives 56; anything else returns an
    ''' empty string.
    ''' </summary>
    Private Function GetConversionIntegerNumber2SequenzaEscapeNumber(n As Integer) As String
        If n = 1 Then
            Return "41"
        ElseIf n = 2 Then
            Return "42"
        ElseIf n = 3 Then
            Return "43"
        ElseIf n = 4 Then
            Return "44"
        ElseIf n = 5 Then
            Return "45"
        ElseIf n = 6 Then
            Return "46"
        ElseIf n = 7 Then
            Return "47"
        ElseIf n = 8 Then
            Return "48"
        ElseIf n = 9 Then
            Return "49"
        ElseIf n = 10 Then
            Return "4A"
        ElseIf n = 11 Then
            Return "4B"
        ElseIf n = 12 Then
            Return "4C"
        ElseIf n = 13 Then
            Return "4D"
        ElseIf n = 14 Then
            Return "4E"
        ElseIf n = 15 Then
            Return "4F"
        ElseIf n = 16 Then
            Return "50"
        ElseIf n = 17 Then
            Return "51"
        ElseIf n = 18 Then
            Return "52"
        ElseIf n = 19 Then
            Return "53"
        ElseIf n = 20 Then
            Return "54"
        ElseIf n = 21 Then
            Return "55"
        ElseIf n = 22 Then
            Return "56"
        ElseIf n = 23 Then
            Return "57"
        ElseIf n = 24 Then
            Return "58"
        ElseIf n = 25 Then
            Return "59"
        ElseIf n = 26 Then
            Return "5A"
        ElseIf n = 27 Then
            Return "5B"
        ElseIf n = 28 Then
            Return "5C"
        ElseIf n = 29 Then
            Return "5D"
        ElseIf n = 30 Then
            Return "5E"
        ElseIf n = 31 Then
            Return "5F"
        ElseIf n = 32 Then
            Return "60"
        ElseIf n = 33 Then
            Return "61"
        ElseIf n = 34 Then
            Return "62"
        ElseIf n = 35 Then
            Return "63"
        ElseIf n = 36 Then
            Return "64"
        ElseIf n = 37 Then
            Return "65"
        ElseIf n = 38 Then
            Return "66"
        ElseIf n = 39 Then
            Return "67"
        ElseIf n = 40 Then
            Return "68"
        ElseIf n = 41 Then
            Return "69"
        ElseIf n = 42 Then
            Return "6A"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns −1 when the printer dialog is cancelled. It returns 1 when the file cannot be built,
    ''' when the type is unknown or when anything throws, and 0 once the file has been handed to
    ''' RawPrinterHelper.SendFileToPrinter.
    ''' </summary>
    Public Function StampaTestoInBraille(sNomeStampante As String) As Integer
        Try
            ' The incoming name is stored first so the dialog opens with it preselected. The
            ' chosen name then replaces it and is saved with the other settings before the file is
            ' built. A cancelled dialog leaves the incoming name in gsNomeStampanteBraille,
            ' unsaved.
            gsNomeStampanteBraille = sNomeStampante
            Dim nomestp As String = SelezionaStampanteBrailleDaListaStampantiWindows()
            If nomestp = "" Then
                Return -1
            End If
            gsNomeStampanteBraille = nomestp
            SaveBraillePrintSettings(NOMEFILE_BRAILLE_PRINT_SETTINGS)

            ' The writer is chosen by exact, case-sensitive matching on gsTipoStampanteBraille.
            ' Two types share CreaFileRawGENERIC, and an empty or unmatched type returns 1 without
            ' writing a file.
            Select Case gsTipoStampanteBraille
                Case "ViewPlus"
                    If CreaFileRawEmBraille(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case "Enabling technologies"
                    If CreaFileRawEnablingTechnologiesROMEO(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case "Nippon Lanvono Gemini Super"
                    If CreaFileRawGeminiSuper(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case "Harpo Mountbatten"
                    If CreaFileRawMountbatten(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case "Braillo"
                    If CreaFileRawGENERIC(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case "Index"
                    If CreaFileRawIndex(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case "Generic"
                    If CreaFileRawGENERIC(sNomeFileTmpBraille) = False Then
                        Return 1
                    End If
                Case Else
                    Return 1
            End Select

            ' The raw file is sent as written, so BraillePattern must already be converted for the
            ' chosen printer.
            RawPrinterHelper.SendFileToPrinter(gsNomeStampanteBraille, sNomeFileTmpBraille)

            Return 0
        Catch e As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Lists every entry of TipiStampantiBrailleGestite and preselects the current
    ''' gsTipoStampanteBraille, or index 0 if none matches. It returns the picked string, or an
    ''' empty string on cancel, and does not store the result.
    ''' </summary>
    Function SelezionaTipoStampanteBraille() As String
        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_SelezionaTipoStampanteBraille

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In TipiStampantiBrailleGestite
            ' ReDim Preserve grows the dialog's array by one on each pass and keeps the earlier
            ' entries.
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss

            If gsTipoStampanteBraille = ss Then
                iSel = cc
            End If

            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return ""
        Else
            Return oSelezionaStringaInLista.sResult
        End If
    End Function

    ''' <summary>
    ''' Uses the same dialog pattern over the printers from StampaInNero.GetListOfInstalledPrinters.
    ''' Preselection compares names case-sensitively, unlike StampantePresenteNelPc.
    ''' </summary>
    Function SelezionaStampanteBrailleDaListaStampantiWindows() As String
        Dim nomiStampantiPresentiNelPC() As String = StampaInNero.GetListOfInstalledPrinters()
        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_StampaInNeroSelezionaStampante

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In nomiStampantiPresentiNelPC
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = nomiStampantiPresentiNelPC(cc)

            If gsNomeStampanteBraille = ss Then
                iSel = cc
            End If

            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return ""
        Else
            Return oSelezionaStringaInLista.sResult
        End If
    End Function


    ''' <summary>
    ''' True when any installed printer's name equals sNomeStampante after both are passed through
    ''' ToLower; the loop stops at the first match.
    ''' </summary>
    Function StampantePresenteNelPc(sNomeStampante As String) As Boolean
        Dim nomiStampantiPresentiNelPC() As String = StampaInNero.GetListOfInstalledPrinters()
        Dim bFound As Boolean = False
        For Each sStampante As String In nomiStampantiPresentiNelPC
            If sNomeStampante.ToLower = sStampante.ToLower Then
                bFound = True
                Exit For
            End If
        Next

        If bFound = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Offers 20 to 42 characters per line, preselecting the current ginCarPerRigaStampaBraille. It
    ''' returns −1 on cancel, otherwise the number at the dialog's iResult index, and does not store
    ''' the value.
    ''' </summary>
    Function SelezionaCaratteriPerRigaStampaBraille() As Integer
        Dim elenconumerocarperriga As String() = {"20", "21", "22", "23",
                                             "24", "25", "26", "27",
                                             "28", "29", "30", "31",
                                             "32", "33", "34", "35",
                                             "36", "37", "38", "39",
                                             "40", "41", "42"}

        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_NumeroCaratteriPerRiga

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In elenconumerocarperriga
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss

            ' CInt parses each entry, so the preselection match is numeric, not textual.
            If CInt(ss) = ginCarPerRigaStampaBraille Then
                iSel = cc
            End If

            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return -1
        Else
            Return CInt(elenconumerocarperriga(oSelezionaStringaInLista.iResult))
        End If
    End Function

    ''' <summary>
    ''' Uses the same pattern for 20 to 30 lines per page, returning −1 on cancel.
    ''' </summary>
    Function SelezionaRighePerPaginaStampaBraille() As Integer
        Dim elencorighe As String() = {"20", "21", "22", "23",
                                             "24", "25", "26", "27",
                                             "28", "29", "30"}
        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_NumeroRighePerPagina

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In elencorighe
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss

            If CInt(ss) = ginRighePerPaginaStampaBraille Then
                iSel = cc
            End If

            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return -1
        Else
            Return CInt(elencorighe(oSelezionaStringaInLista.iResult))
        End If
    End Function

    ''' <summary>
    ''' Returns 0 on cancel, while the length picker returns −1. Widths run from 3 to 12 inches in
    ''' half steps; those below 8 have no code in the second branch of
    ''' GetConversionPollici2SequenzaEscapeNumber.
    ''' </summary>
    Function SelezionaLarghezzaFoglioStampaBraille() As Single
        ' The entries are written with a decimal comma. They are read with the comma turned into a
        ' point under the invariant culture, so "3,5" is 3.5 whatever the machine's culture.
        Dim elencoLarghezze As String() = {"3,0", "3,5", "4,0", "4,5",
                                             "5,0", "5,5", "6,0", "6,5",
                                             "7,0", "7,5", "8,0", "8,5",
                                             "9,0", "9,5", "10,0", "10,5",
                                             "11,0", "11,5", "12,0"}
        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_NumeroPolliciLarghezzaFoglio

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In elencoLarghezze
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss

            ' Half inches are exact in Single, so equality finds the stored width; a stored value
            ' not in the list leaves row 0 preselected.
            If Convert.ToSingle(ss.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture) = giLarghezzaFoglioStampaBrailleInPollici Then
                iSel = cc
            End If

            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return 0
        Else
            ' The chosen entry is parsed with the same comma-to-point step, so "9,5" gives 9.5.
            Return Convert.ToSingle(elencoLarghezze(oSelezionaStringaInLista.iResult).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        End If
    End Function

    ''' <summary>
    ''' Offers lengths from 4 to 14 inches in half steps, parsed the same way as the widths; returns
    ''' −1 on cancel.
    ''' </summary>
    Function SelezionaLunghezzaFoglioStampaBraille() As Single
        Dim elencoLunghezze As String() = {"4,0", "4,5",
                                             "5,0", "5,5",
                                             "6,0", "6,5",
                                             "7,0", "7,5",
                                             "8,0", "8,5",
                                             "9,0", "9,5",
                                             "10,0", "10,5",
                                             "11,0", "11,5",
                                             "12,0", "12,5",
                                             "13,0", "13,5",
                                             "14,0"}
        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_NumeroPolliciLunghezzaFoglio

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In elencoLunghezze
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss

            If Convert.ToSingle(ss.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture) = giLunghezzaFoglioStampaBrailleInPollici Then
                iSel = cc
            End If

            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return -1
        Else
            Return Convert.ToSingle(elencoLunghezze(oSelezionaStringaInLista.iResult).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        End If
    End Function

    ''' <summary>
    ''' salva le impostazioni per la stampa in braille non standard
    ''' </summary>
    ''' <param name="nomefile"></param>
    ''' <returns></returns>
    Function SaveBraillePrintSettings(nomefile As String) As Boolean
        Dim bw As BinaryWriter = Nothing

        Try
            ' Deleting first is needed because CreateNew throws on an existing file. Any failure
            ' returns False after closing the writer.
            If File.Exists(nomefile) Then
                File.Delete(nomefile)
            End If

            Dim fs As FileStream = New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            bw = New BinaryWriter(fs)
            ' This field order is the file format: Int32 characters per line, Int32 lines per
            ' page, printer name as a length-prefixed string, Single width, Single length, Boolean
            ' page-number flag, then the printer type as a string. LoadBraillePrintSettings reads
            ' in the same order, so new fields must be appended at the end.
            bw.Write(ginCarPerRigaStampaBraille)
            bw.Write(ginRighePerPaginaStampaBraille)
            bw.Write(gsNomeStampanteBraille)
            bw.Write(giLarghezzaFoglioStampaBrailleInPollici)
            bw.Write(giLunghezzaFoglioStampaBrailleInPollici)
            bw.Write(gbPageNumber)
            bw.Write(gsTipoStampanteBraille)
            bw.Close()
            Return True
        Catch e As Exception
            If bw IsNot Nothing Then
                bw.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' carica le impostazioni per la stampa in braille non standard
    ''' </summary>
    ''' <param name="nomefile"></param>
    ''' <returns></returns>
    Function LoadBraillePrintSettings(nomefile As String) As Boolean
        Dim br As BinaryReader = Nothing

        Try
            ' Returns False when the file is missing, leaving every global unchanged, or when
            ' opening fails. A file whose individual reads fail still returns True.
            If File.Exists(nomefile) = False Then Return False

            Dim fs As FileStream = New FileStream(nomefile, FileMode.Open, FileAccess.Read)
            br = New BinaryReader(fs)
            ' Each field is read in its own Try so a shorter file still loads what it has. Once a
            ' read reaches the end of the stream, every later read fails too, so all remaining
            ' fields take their defaults: 32 characters, 22 lines, empty printer name, 9 by 12
            ' inches, page numbers on, empty type.
            Try
                ginCarPerRigaStampaBraille = br.ReadInt32
            Catch e As Exception
                ginCarPerRigaStampaBraille = 32
            End Try

            Try
                ginRighePerPaginaStampaBraille = br.ReadInt32
            Catch e As Exception
                ginRighePerPaginaStampaBraille = 22
            End Try

            Try
                gsNomeStampanteBraille = br.ReadString
            Catch e As Exception
                gsNomeStampanteBraille = ""
            End Try

            Try
                giLarghezzaFoglioStampaBrailleInPollici = br.ReadSingle
            Catch e As Exception
                giLarghezzaFoglioStampaBrailleInPollici = 9
            End Try

            Try
                giLunghezzaFoglioStampaBrailleInPollici = br.ReadSingle
            Catch e As Exception
                giLunghezzaFoglioStampaBrailleInPollici = 12
            End Try

            Try
                gbPageNumber = br.ReadBoolean
            Catch e As Exception
                gbPageNumber = True
            End Try

            Try
                gsTipoStampanteBraille = br.ReadString
            Catch e As Exception
                gsTipoStampanteBraille = ""
            End Try

            ' Closing the reader also closes its FileStream.
            br.Close()
            Return True
        Catch e As Exception
            If br IsNot Nothing Then
                br.Close()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' crea un file di testo con i codici da 32 a 255 e il carattere
    ''' che ciascuno rappresenta decodificato in UTF7
    ''' </summary>
    ''' <param name="sNomefile"></param>
    ''' <returns></returns>
    Public Function CreaFileDiTestoConTabellaBraille(sNomefile As String) As Boolean
        Dim w As StreamWriter = Nothing
        Try
            ' The file is deleted first because CreateNew throws if it exists.
            If File.Exists(sNomefile) = True Then
                File.Delete(sNomefile)
            End If

            Dim fs As FileStream = New FileStream(sNomefile, FileMode.CreateNew, FileAccess.Write)
            w = New StreamWriter(fs)

            ' Writes 224 entries, codes 32 to 255, each decoded on its own with UTF7 and followed
            ' by a tab. Everything goes on a single line with no line breaks.
            For i As Integer = &H20 To &HFF
                Dim byteArray As Byte() = {CByte(i)}
                ' CStr(i) prints the code in decimal, so code 65 gives "65: A" followed by a tab.
                Dim ss As String = CStr(i) & ": " & New String(Encoding.UTF7.GetChars(byteArray)) & vbTab
                w.Write(ss)
            Next

            w.Close()
            Return True
        Catch e As Exception
            If w IsNot Nothing Then
                w.Close()
            End If
            Return False
        End Try
    End Function
End Module
