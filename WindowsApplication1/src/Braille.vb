Option Explicit On

Imports System.IO.Ports
Imports System.Runtime.InteropServices

Module Braille

    Private Const BLINKING_TIME_TOUCHME As Integer = 500 ' intermittenza cursore riga braille TouchMe
    Private Const BLINKING_TIME_HIMS As Integer = 500
    Private Const BLINKING_TIME_LUCE As Integer = 500

    ''' <summary>
    ''' Poll periods in milliseconds. Each device thread sleeps this long per loop and adds it to
    ''' its blink and double-click counters. TouchMe and HIMS test the blink counter for equality
    ''' with 500, so 100 ms gives 5 ticks and 50 ms gives 10 ticks; these two intervals must divide
    ''' 500 exactly. Luce tests with &gt;=, so its counter goes 200, 400, 600 and the cursor toggles
    ''' every 600 ms.
    ''' </summary>
    Private Const INTERVAL_TIME_TOUCHME As Integer = 100
    Private Const INTERVAL_TIME_HIMS As Integer = 50
    Private Const INTERVAL_TIME_LUCE As Integer = 200

    ''' <summary>
    ''' Cursor cell within the shown window, stored by BrailleOutString and reused by every blink
    ''' redraw in the polling threads. It is a window offset, not an offset into sbufferBraille.
    ''' </summary>
    Private iCursorBraillePosition As Integer


#Region "GENERALE"
    ''' <summary>
    ''' Handle of the device polling thread started last. Every init and search routine overwrites
    ''' it and every shutDown routine aborts it, so shutdown reaches only the most recently started
    ''' thread.
    ''' </summary>
    Public trd As Threading.Thread
    Public Const WM_USER As Integer = &H400
    ''' <summary>
    ''' WM_USER is the Windows base for application-defined messages, so this constant works out to
    ''' &amp;H784.
    ''' </summary>
    Public Const WM_BRAILLEKEY = WM_USER + &H384
    Public Const MAX_KEY_LENGTH As Integer = 100

#End Region


#Region "TOUCHME"
    ''' <summary>
    ''' Device driver entry points, called with Cdecl. Boolean results use .NET's default
    ''' marshalling as a 4-byte Win32 BOOL. BrailleOpen takes a port type
    ''' (Common.PORT_TYPE_DEFAULT_COM or Common.PORT_TYPE_DEFAULT_USB in this module) and a port
    ''' number. It must succeed before the display-info, update and key calls are used, and
    ''' BrailleClose ends the session.
    ''' </summary>
    <DllImport("SeikaDevice.DLL", EntryPoint:="BrailleOpen", CallingConvention:=CallingConvention.Cdecl)>
    Public Function BrailleOpen(ByVal portType As Integer,
       ByVal portNumber As Integer) As Boolean
    End Function

    ' Version for C# whit Handle
    <DllImport("SeikaDevice.DLL", EntryPoint:="BrailleOpen2", CallingConvention:=CallingConvention.Cdecl)>
    Public Function BrailleOpen2(ByVal hwnd As IntPtr, ByVal portType As Integer, ByVal portNumber As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Returns the cell and button counts through ByRef arguments. Only the cell count is read
    ''' afterwards, and it alone selects the device family: 16 cells means Luce, while 40 or 80
    ''' cells means TouchMe.
    ''' </summary>
    <DllImport("SeikaDevice.DLL", EntryPoint:="GetBrailleDisplayInfo", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetBrailleDisplayInfo(ByRef numberOfCells As Integer,
       ByRef numberOfButtons As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Sends one byte per cell, with dot n in bit n-1 as ConvertPointsToBraillePattern builds it.
    ''' In this module the count comes from String2Braille, which sets it to Common.lenRigaBraille.
    ''' </summary>
    <DllImport("SeikaDevice.DLL", EntryPoint:="UpdateBrailleDisplay", CallingConvention:=CallingConvention.Cdecl)>
    Public Function UpdateBrailleDisplay(ByVal pMainCells As Byte(),
        ByVal mainCellsCount As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Polled by the TouchMe and Luce threads. pKey receives a front-key value and routingKey a
    ''' routing-key number. The threads handle a positive key first, then a positive routing key,
    ''' and otherwise set TastoCRPremuto back to -1.
    ''' </summary>
    <DllImport("SeikaDevice.DLL", EntryPoint:="GetBrailleKey", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetBrailleKey(ByRef pKey As Integer, ByRef routingKey As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Routing key written by the polling threads and read on the UI thread by SingleClickCR,
    ''' DoubleClickCR and ScriviCarattere. On TouchMe and Luce, -1 means the last successful poll
    ''' reported no key.
    ''' </summary>
    Public TastoCRPremuto As Integer = -1

    <DllImport("SeikaDevice.DLL", EntryPoint:="BrailleClose", CallingConvention:=CallingConvention.Cdecl)>
    Public Function BrailleClose() As Boolean
    End Function

#End Region


#Region "HIMS"


    Public Const WM_RECEIVE_DATA As Integer = WM_USER + &HBBB
    Public Const WM_READ_DATA As Integer = WM_USER + &HBBC
    Public Const WM_COMM_READ As Integer = WM_USER + &H64 ' &H464

    ' HANSONE connect ---------------------------------------------------------------------------------------------
    <DllImport("HanSoneConnect.DLL", EntryPoint:="Open", CallingConvention:=CallingConvention.Cdecl)>
    Public Function Open(ByVal port As String, ByVal hwnd As IntPtr, ByVal windowMessageToUse As UInt32) As Int32
    End Function

    ''' <summary>
    ''' Takes only the cell array, with no count. BrailleOutString passes the array that
    ''' String2Braille has resized to exactly Common.lenRigaBraille cells.
    ''' </summary>
    <DllImport("HanSoneConnect.DLL", EntryPoint:="SendData", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SendData(ByVal pMainCells As Byte()) As Boolean
    End Function

    ''' <summary>
    ''' Read once after a successful Open to fill Common.lenRigaBraille, which sets the window width
    ''' for paging and rendering.
    ''' </summary>
    <DllImport("HanSoneConnect.DLL", EntryPoint:="GetBSCellCount", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetBSCellCount() As Int32
    End Function

    <DllImport("HanSoneConnect.DLL", EntryPoint:="CellCount", CallingConvention:=CallingConvention.Cdecl)>
    Public Function CellCount() As Int32
    End Function

    ''' <summary>
    ''' Called by shutDownHIMSBraille. Inside this module the bare name Close binds to this import.
    ''' </summary>
    <DllImport("HanSoneConnect.DLL", EntryPoint:="Close", CallingConvention:=CallingConvention.Cdecl)>
    Public Function Close() As Boolean
    End Function

    ''' <summary>
    ''' Polled by ThreadTaskHIMSBraille. That thread reads wParam as the event kind (0 routing, 1
    ''' key down, 2 key up) and lParam as the routing index or key value.
    ''' </summary>
    <DllImport("HanSoneConnect.DLL", EntryPoint:="GetKeyData", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetKeyData(ByRef wParam As Int32, ByRef lParam As Int32) As Boolean
    End Function

#End Region

#Region "HIMS"

    Public bPremutoTastoConAlt As Boolean = False
    ''' <summary>
    ''' Hand-off slot from the chord decoders to ScriviCarattere, which runs on the UI thread. It is
    ''' cleared only after a focused rich text box, text box or combo box has received the
    ''' character. Until then it keeps its value.
    ''' </summary>
    Dim CaratterePerkins As String = ""
    ''' <summary>
    ''' Six-dot table, one row per character: column 0 is the character and column 1 its raised dots
    ''' as ascending digits. Char2Pattern searches column 0, and the chord decoders search column 1
    ''' for an exact string match. Both stop at the first hit, so duplicates resolve to the earlier
    ''' row. For example, dots "1" decode to "a", never "A", and "346" decodes to "0" before "ò".
    ''' The space row has empty dots, so a chord with no dots in 1–8 types a space.
    ''' </summary>
    Private BrailleTableITA_6DOTS(,) As String = {
{"a", "1"},
{"b", "12"},
{"c", "14"},
{"d", "145"},
{"e", "15"},
{"f", "124"},
{"g", "1245"},
{"h", "125"},
{"i", "24"},
{"j", "245"},
{"k", "13"},
{"l", "123"},
{"m", "134"},
{"n", "1345"},
{"o", "135"},
{"p", "1234"},
{"q", "12345"},
{"r", "1235"},
{"s", "234"},
{"t", "2345"},
{"u", "136"},
{"v", "1236"},
{"w", "2456"},
{"x", "1346"},
{"y", "13456"},
{"z", "1356"},
{"A", "1"},
{"B", "12"},
{"C", "14"},
{"D", "145"},
{"E", "15"},
{"F", "124"},
{"G", "1245"},
{"H", "125"},
{"I", "24"},
{"J", "245"},
{"K", "13"},
{"L", "123"},
{"M", "134"},
{"N", "1345"},
{"O", "135"},
{"P", "1234"},
{"Q", "12345"},
{"R", "1235"},
{"S", "234"},
{"T", "2345"},
{"U", "136"},
{"V", "1236"},
{"W", "2456"},
{"X", "1346"},
{"Y", "13456"},
{"Z", "1356"},
{"0", "346"},
{"1", "16"},
{"2", "126"},
{"3", "146"},
{"4", "1456"},
{"5", "156"},
{"6", "1246"},
{"7", "12456"},
{"8", "1256"},
{"9", "246"},
{"€", "15"},
{"à", "12356"},
{"è", "2346"},
{"é", "123456"},
{"ì", "34"},
{"ò", "346"},
{"ù", "23456"},
{"À", "12356"},
{"È", "2346"},
{"É", "123456"},
{"Ì", "34"},
{"Ò", "346"},
{"Ù", "23456"},
{"ä", "345"},
{"ë", "1246"},
{"ï", "12456"},
{"ö", "246"},
{"ü", "1256"},
{"Ä", "345"},
{"Ë", "1246"},
{"Ï", "12456"},
{"Ö", "246"},
{"Ü", "1256"},
{"â", "16"},
{"ê", "126"},
{"î", "146"},
{"ô", "1456"},
{"û", "156"},
{"Â", "16"},
{"Ê", "126"},
{"Î", "146"},
{"Ô", "1456"},
{"Û", "156"},
{"á", "12356"},
{"í", "34"},
{"ó", "346"},
{"ú", "23456"},
{"Á", "12356"},
{"Í", "34"},
{"Ó", "346"},
{"Ú", "23456"},
{"ñ", "12456"},
{"Ñ", "12456"},
{"ç", "12346"},
{"Ç", "12346"},
{" ", ""},
{"#", "3456"},
{"$", "46"},
{"%", "123456"},
{"&", "12346"},
{"@", "345"},
{"§", "346"},
{"""", "4"},
{"'", "6"},
{"(", "26"},
{")", "35"},
{"+", "235"},
{"-", "36"},
{"*", "35"},
{"÷", "256"},
{"=", "2356"},
{"<", "126"},
{">", "345"},
{"/", "34"},
{"\", "16"},
{",", "2"},
{";", "23"},
{".", "3"},
{":", "25"},
{"?", "26"},
{"¿", "26"},
{"!", "235"},
{"¡", "235"},
{"[", "12356"},
{"]", "23456"},
{"{", "12346"},
{"}", "13456"},
{"|", "34"},
{"_", "456"},
{"«", "236"},
{"»", "356"},
{"°", "356"},
{"đ", "1456"},
{"Đ", "1456"},
{"č", "16"},
{"Č", "16"},
{"ž", "2346"},
{"Ž", "2346"},
{"ć", "146"},
{"Ć", "146"},
{"š", "156"},
{"Š", "156"},
{"~", "2345"},
{"£", "456"}}

    ''' <summary>
    ''' Eight-dot table in the same {character, dots} layout; capitals add dot 7, so "A" is "17".
    ''' All lookups start at row 31, which skips rows 0–30 with empty characters. Row 31 also has an
    ''' empty character, so the chord "45678" finds it and sends nothing. Dot strings must keep
    ''' ascending order, because the decoders build their key string as "1" to "8" in order and
    ''' compare whole strings.
    ''' </summary>
    Private BrailleTableITA_8DOTS(,) As String = {
{"", "34578"},
{"", "358"},
{"", "15678"},
{"", "1478"},
{"", "14578"},
{"", "1578"},
{"", "12478"},
{"", "124578"},
{"", "12578"},
{"", "2478"},
{"", "24578"},
{"", "145678"},
{"", "12378"},
{"", "357"},
{"", "134578"},
{"", "24568"},
{"", "123478"},
{"", "1234578"},
{"", "123578"},
{"", "23478"},
{"", "234578"},
{"", "13678"},
{"", "123678"},
{"", "245678"},
{"", "134678"},
{"", "125678"},
{"", "135678"},
{"", "14678"},
{"", "23678"},
{"", "234567"},
{"", "35678"},
{"", "45678"},
{" ", ""},
{"!", "5"},
{"""", "4"},
{"#", "3456"},
{"$", "46"},
{"%", "123456"},
{"&", "12346"},
{"'", "6"},
{"(", "236"},
{")", "356"},
{"*", "35"},
{"+", "235"},
{",", "2"},
{"-", "36"},
{".", "3"},
{"/", "256"},
{"0", "346"},
{"1", "16"},
{"2", "126"},
{"3", "146"},
{"4", "1456"},
{"5", "156"},
{"6", "1246"},
{"7", "12456"},
{"8", "1256"},
{"9", "246"},
{":", "25"},
{";", "23"},
{"<", "56"},
{"=", "2356"},
{">", "45"},
{"?", "26"},
{"@", "3457"},
{"A", "17"},
{"B", "127"},
{"C", "147"},
{"D", "1457"},
{"E", "157"},
{"F", "1247"},
{"G", "12457"},
{"H", "1257"},
{"I", "247"},
{"J", "2457"},
{"K", "137"},
{"L", "1237"},
{"M", "1347"},
{"N", "13457"},
{"O", "1357"},
{"P", "12347"},
{"Q", "123457"},
{"R", "12357"},
{"S", "2347"},
{"T", "23457"},
{"U", "1367"},
{"V", "12367"},
{"W", "24567"},
{"X", "13467"},
{"Y", "134567"},
{"Z", "13567"},
{"[", "12356"},
{"\", "347"},
{"]", "23456"},
{"^", "23467"},
{"_", "456"},
{"`", "345"},
{"a", "1"},
{"b", "12"},
{"c", "14"},
{"d", "145"},
{"e", "15"},
{"f", "124"},
{"g", "1245"},
{"h", "125"},
{"i", "24"},
{"j", "245"},
{"k", "13"},
{"l", "123"},
{"m", "134"},
{"n", "1345"},
{"o", "135"},
{"p", "1234"},
{"q", "12345"},
{"r", "1235"},
{"s", "234"},
{"t", "2345"},
{"u", "136"},
{"v", "1236"},
{"w", "2456"},
{"x", "1346"},
{"y", "13456"},
{"z", "1356"},
{"{", "123468"},
{"|", "34"},
{"}", "134568"},
{"~", "2346"},
{"⌂", "4567"},
{"Ç", "123467"},
{"ü", "12568"},
{"é", "1234568"},
{"â", "168"},
{"ä", "27"},
{"à", "123568"},
{"å", "345678"},
{"ç", "1234678"},
{"ê", "57"},
{"ë", "12468"},
{"è", "23468"},
{"ï", "124568"},
{"î", "1468"},
{"ì", "348"},
{"Ä", "47"},
{"Å", "34567"},
{"É", "12345678"},
{"æ", "58"},
{"Æ", "68"},
{"ô", "14568"},
{"ö", "2468"},
{"ò", "3468"},
{"û", "1568"},
{"ù", "234568"},
{"ÿ", "67"},
{"Ö", "138"},
{"Ü", "178"},
{"ø", "568"},
{"£", "467"},
{"Ø", "2467"},
{"×", "2348"},
{"ƒ", "12468"},
{"á", "238"},
{"í", "278"},
{"ó", "378"},
{"ú", "478"},
{"ñ", "567"},
{"Ñ", "124567"},
{"ª", "1258"},
{"º", "2458"},
{"¿", "38"},
{"®", "12358"},
{"¬", "25678"},
{"½", "12368"},
{"¼", "1368"},
{"¡", "367"},
{"«", "2368"},
{"»", "3568"},
{"░", "78"},
{"▒", "3678"},
{"▓", "235678"},
{"│", "237"},
{"┤", "13568"},
{"Á", "28"},
{"Â", "167"},
{"À", "1235678"},
{"©", "1278"},
{"╣", "457"},
{"║", "1378"},
{"╗", "12458"},
{"╝", "2678"},
{"¢", "1678"},
{"¥", "468"},
{"┐", "2568"},
{"└", "3458"},
{"┴", "1268"},
{"┬", "24678"},
{"├", "48"},
{"─", "458"},
{"┼", "12467"},
{"ã", "34678"},
{"Ã", "3467"},
{"╚", "2378"},
{"╔", "23567"},
{"╩", "8"},
{"╦", "123458"},
{"╠", "1238"},
{"═", "2578"},
{"╬", "1245678"},
{"¤", "4678"},
{"ð", "23458"},
{"Ð", "3567"},
{"Ê", "1267"},
{"Ë", "2358"},
{"È", "234678"},
{"ı", "248"},
{"Í", "258"},
{"Î", "1467"},
{"Ï", "23568"},
{"┘", "678"},
{"┌", "257"},
{"█", "2367"},
{"▄", "12567"},
{"¦", "158"},
{"Ì", "3478"},
{"▀", "2567"},
{"Ó", "3578"},
{"ß", "34568"},
{"Ô", "14567"},
{"Ò", "34678"},
{"õ", "1358"},
{"Õ", "267"},
{"µ", "1348"},
{"þ", "12348"},
{"Þ", "2357"},
{"Ú", "268"},
{"Û", "1567"},
{"Ù", "2345678"},
{"ý", "1345678"},
{"Ý", "5678"},
{"¯", "4578"},
{"´", "12678"},
{New String(ChrW(&HAD), 4), "368"},
{"±", "23578"},
{"‗", "1248"},
{"¾", "13468"},
{"¶", "1458"},
{"§", "13458"},
{"÷", "13478"},
{"¸", "13578"},
{"°", "4568"},
{"¨", "123567"},
{"·", "37"},
{"¹", "18"},
{"³", "148"},
{"²", "128"},
{"■", "1234567"},
{ChrW(&HA0), "7"}}

    ''' <summary>
    ''' Eight-dot music table, searched from row 0. It is used only when Common.brailleType is 8,
    ''' the user name and surname equal the literals tested below, and
    ''' Common.gbwrite8DotsMusicBraille is set. A few characters appear twice ("ß", "µ", "§"), and
    ''' the first row wins. So "§" is displayed as 13458, while typing 357 still decodes to "§".
    ''' </summary>
    Private BrailleTableITA_8DOTS_MUSICALE(,) As String = {
{" ", ""},
{"!", "2358"},
{"""", "4"},
{"#", "3456"},
{"$", "46"},
{"%", "468"},
{"&", "23578"},
{"'", "3"},
{"(", "23567"},
{")", "23568"},
{"*", "35"},
{"+", "235"},
{",", "2"},
{"-", "36"},
{".", "256"},
{"/", "347"},
{"0", "2458"},
{"1", "18"},
{"2", "128"},
{"3", "148"},
{"4", "1458"},
{"5", "158"},
{"6", "1248"},
{"7", "12458"},
{"8", "1258"},
{"9", "248"},
{":", "25"},
{";", "23"},
{"<", "126"},
{"=", "2356"},
{">", "345"},
{"?", "26"},
{"@", "3468"},
{"A", "17"},
{"B", "127"},
{"C", "147"},
{"D", "1457"},
{"E", "157"},
{"F", "1247"},
{"G", "12457"},
{"H", "1257"},
{"I", "247"},
{"J", "2457"},
{"K", "137"},
{"L", "1237"},
{"M", "1347"},
{"N", "13457"},
{"O", "1357"},
{"P", "12347"},
{"Q", "123457"},
{"R", "12357"},
{"S", "2347"},
{"T", "23457"},
{"U", "1367"},
{"V", "12367"},
{"W", "24567"},
{"X", "13467"},
{"Y", "134567"},
{"Z", "13567"},
{"[", "1235678"},
{"\", "347"},
{"]", "2345678"},
{"^", "45"},
{"_", "456"},
{"`", "4"},
{"a", "1"},
{"b", "12"},
{"c", "14"},
{"d", "145"},
{"e", "15"},
{"f", "124"},
{"g", "1245"},
{"h", "125"},
{"i", "24"},
{"j", "245"},
{"k", "13"},
{"l", "123"},
{"m", "134"},
{"n", "1345"},
{"o", "135"},
{"p", "1234"},
{"q", "12345"},
{"r", "1235"},
{"s", "234"},
{"t", "2345"},
{"u", "136"},
{"v", "1236"},
{"w", "2456"},
{"x", "1346"},
{"y", "13456"},
{"z", "1356"},
{"{", "1234678"},
{"}", "1345678"},
{"⌂", "4567"},
{"Ç", "123468"},
{"ü", "1256"},
{"é", "123456"},
{"â", "16"},
{"ä", "3458"},
{"à", "12356"},
{"å", "345678"},
{"ç", "12346"},
{"ê", "1268"},
{"ë", "1246"},
{"è", "2346"},
{"ï", "12456"},
{"î", "146"},
{"ì", "34"},
{"Ä", "3457"},
{"Å", "34567"},
{"É", "1234567"},
{"æ", "5"},
{"Æ", "6"},
{"ô", "1456"},
{"ö", "246"},
{"ò", "346"},
{"û", "156"},
{"ù", "23456"},
{"ÿ", "134568"},
{"Ö", "2467"},
{"Ü", "12567"},
{"ø", "568"},
{"£", "1238"},
{"Ø", "2467"},
{"×", "2348"},
{"ƒ", "12468"},
{"á", "238"},
{"í", "278"},
{"ó", "378"},
{"ú", "478"},
{"ñ", "124568"},
{"Ñ", "124567"},
{"ª", "1258"},
{"º", "2458"},
{"¿", "38"},
{"®", "12358"},
{"¬", "25678"},
{"½", "12368"},
{"¼", "1368"},
{"¡", "367"},
{"«", "236"},
{"»", "356"},
{"░", "78"},
{"▒", "3678"},
{"▓", "235678"},
{"│", "237"},
{"┤", "13568"},
{"Á", "28"},
{"Â", "167"},
{"À", "1235678"},
{"╣", "457"},
{"║", "1378"},
{"╗", "12458"},
{"╝", "2678"},
{"¢", "56"},
{"¥", "468"},
{"┐", "2568"},
{"└", "3458"},
{"┴", "1268"},
{"┬", "24678"},
{"├", "48"},
{"─", "458"},
{"┼", "12467"},
{"ã", "34678"},
{"Ã", "3467"},
{"╚", "2378"},
{"╔", "23567"},
{"╩", "8"},
{"╦", "123458"},
{"╠", "1238"},
{"═", "2578"},
{"╬", "1245678"},
{"¤", "4678"},
{"ð", "23458"},
{"Ð", "3567"},
{"Ê", "1267"},
{"Ë", "2358"},
{"È", "234678"},
{"ı", "248"},
{"Í", "258"},
{"Î", "1467"},
{"Ï", "23568"},
{"┘", "678"},
{"┌", "257"},
{"█", "2367"},
{"▄", "12567"},
{"¦", "158"},
{"Ì", "3478"},
{"▀", "2567"},
{"Ó", "3578"},
{"ß", "34568"},
{"Ô", "14567"},
{"Ò", "34678"},
{"õ", "1358"},
{"Õ", "267"},
{"µ", "1348"},
{"þ", "12348"},
{"Þ", "2357"},
{"Ú", "268"},
{"Û", "1567"},
{"Ù", "2345678"},
{"ý", "1345678"},
{"Ý", "5678"},
{"¯", "4578"},
{"´", "12678"},
{New String(ChrW(&HAD), 4), "368"},
{"±", "23578"},
{"‗", "1248"},
{"¾", "13468"},
{"¶", "1458"},
{"§", "13458"},
{"÷", "13478"},
{"¸", "13578"},
{"¨", "123567"},
{"·", "37"},
{"¹", "18"},
{"³", "148"},
{"²", "128"},
{"■", "1234567"},
{ChrW(&HA0), "7"},
{"α", "178"},
{"ß", "1278"},
{"γ", "124578"},
{"π", "123478"},
{"σ", "23478"},
{"µ", "134"},
{"φ", "12478"},
{"θ", "145678"},
{"ω", "245678"},
{"δ", "14578"},
{"§", "357"},
{"°", "348"}}

    ''' <summary>
    ''' Full text from the last BrailleOutString call. The polling threads page through it in
    ''' windows of Common.lenRigaBraille characters starting at ibufferBraillePosition. It, the
    ''' position, the cursor fields and the selection bounds are changed under lockBufferBraille, so
    ''' a page or blink redraw never combines a new text with an old position. It stays Nothing
    ''' until the first output.
    ''' </summary>
    Private sbufferBraille As String = Nothing
    Private ibufferBraillePosition As Integer = 0
    ''' <summary>
    ''' True while the last output carried a cursor. In that state the page keys send arrow keys
    ''' instead of moving the window, routing keys become clicks, and the threads blink the cursor.
    ''' </summary>
    Private bCursorBraille As Boolean = False
    ''' <summary>
    ''' Inclusive selection bounds in window cells. A -1 in either bound means no selection.
    ''' </summary>
    Private iStartSel As Integer = -1
    Private iEndSel As Integer = -1
    Private ReadOnly lockBufferBraille As New Object

    ''' <summary>
    ''' HIMS key state at indexes 0–8, for key values 1, 2, 4 … 256. PressedKeyList marks keys still
    ''' held, and ReleasedKeyList gathers every key released since the chord began. HimsKeyUp
    ''' decodes the chord once nothing is held.
    ''' </summary>
    Private PressedKeyList(8) As Byte
    Private ReleasedKeyList(8) As Byte

    ''' <summary>
    ''' Replaced on each Luce chord by the eight-element array from GetKeysFromSum.
    ''' </summary>
    Private LuceKeys(8) As Byte

#End Region


#Region "TOUCHME"

    ''' <summary>
    ''' Opens the device on a known port type and number, classifies it by cell count and starts the
    ''' matching polling thread. It returns Common.useBraille, which becomes True only after the
    ''' thread has started.
    ''' </summary>
    Public Function initTouchMeBraille(t As Integer, p As Integer) As Boolean
        Dim bAperta As Boolean = False
        ' Cleared first, so any failure path below leaves braille output disabled.
        Common.useBraille = False
        Try
            ' A driver that fails to load or throws is treated like a failed open: bAperta stays
            ' False and the function returns False.
            bAperta = BrailleOpen(t, p)
        Catch ex As Exception
        End Try
        Dim numCelle As Integer, numTasti As Integer
        Try
            If bAperta Then
                bAperta = GetBrailleDisplayInfo(numCelle, numTasti)
                Common.lenRigaBraille = numCelle
                Common.commPort = p
                ' 16 cells selects the Luce thread, and 40 or 80 selects the TouchMe thread. The
                ' name and type strings set here are the ones the threads and BrailleOutString
                ' compare against, so they must stay identical.
                If numCelle = 16 Then
                    Common.nomeRigaBraille = "Luce Braille"
                    Common.tipoRigaBraille = "Luce Braille"
                    trd = New Threading.Thread(AddressOf ThreadTaskLuceBraille)
                ElseIf numCelle = 40 Then
                    Common.nomeRigaBraille = "TouchMe 40"
                    Common.tipoRigaBraille = "TouchMe"
                    trd = New Threading.Thread(AddressOf ThreadTaskTouchMeBraille)
                ElseIf numCelle = 80 Then
                    Common.nomeRigaBraille = "TouchMe 80"
                    Common.tipoRigaBraille = "TouchMe"
                    trd = New Threading.Thread(AddressOf ThreadTaskTouchMeBraille)
                Else
                    ' Any other cell count closes the session and reports failure without starting
                    ' a thread.
                    BrailleClose()
                    Return False
                End If
                ' If the thread cannot start, the exception is swallowed and useBraille stays
                ' False.
                Try
                    trd.IsBackground = True
                    trd.Start()
                    Common.useBraille = True
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ' Reached only for an exception outside the inner Try blocks, such as one from
            ' GetBrailleDisplayInfo.
            Common.brailleError = True
        End Try
        Return Common.useBraille
    End Function

    ''' <summary>
    ''' Tries each serial port in turn and keeps the first one where BrailleOpen succeeds with a 16,
    ''' 40 or 80 cell display. Any exception on a port, such as a name without trailing digits
    ''' making CInt fail, moves on to the next port. It returns False with useBraille cleared when
    ''' no port qualifies.
    ''' </summary>
    Public Function searchTouchMeBraille() As Boolean
        Dim numCelle As Integer, numTasti As Integer
        Dim porte As String() = SerialPort.GetPortNames()
        Common.portType = Common.PORT_TYPE_DEFAULT_COM
        For i As Integer = 0 To porte.Length - 1
            Try
                Dim porta As String = porte(i)
                ' On the listed hardware variants, the port configured for the first button is
                ' never probed.
                If (Common.MAESTRO_PLUS Or Common.MAESTRO3) AndAlso porta.ToUpper() = Common.sPortNumberButton1.ToUpper() Then
                    Threading.Thread.Sleep(100)
                    Continue For
                End If
                Common.Log("Check TouchMe on port " & porta)
                ' Names of three characters or fewer cannot carry a port number after a "COM"
                ' style prefix and are skipped.
                If porta.Length > 3 Then
                    ' The port's trailing number: "COM3" gives 3, "/dev/ttyS0" gives 0.
                    Dim numPorta As Integer = CInt(System.Text.RegularExpressions.Regex.Match(porta, "\d+$").Value)
                    If BrailleOpen(Common.portType, numPorta) Then
                        GetBrailleDisplayInfo(numCelle, numTasti)
                        Common.useBraille = True
                        Common.lenRigaBraille = numCelle
                        Common.commPort = numPorta
                        If numCelle = 16 Then
                            Common.nomeRigaBraille = "Luce Braille"
                            Common.tipoRigaBraille = "Luce Braille"
                            trd = New Threading.Thread(AddressOf ThreadTaskLuceBraille)
                        ElseIf numCelle = 40 Then
                            Common.nomeRigaBraille = "TouchMe 40"
                            Common.tipoRigaBraille = "TouchMe"
                            trd = New Threading.Thread(AddressOf ThreadTaskTouchMeBraille)
                        ElseIf numCelle = 80 Then
                            Common.nomeRigaBraille = "TouchMe 80"
                            Common.tipoRigaBraille = "TouchMe"
                            trd = New Threading.Thread(AddressOf ThreadTaskTouchMeBraille)
                        Else
                            ' An unsupported cell count closes this port and keeps searching.
                            ' useBraille was already set True above and is reset to False only if
                            ' the loop ends without success.
                            BrailleClose()
                            Continue For
                        End If
                        trd.IsBackground = True
                        trd.Start()
                        Return True
                    End If
                    ' Pause after a failed open before the next port is tried.
                    Threading.Thread.Sleep(100)
                End If
            Catch ex As Exception
            End Try
        Next
        Common.useBraille = False
        Return False
    End Function

    ''' <summary>
    ''' Polling loop for TouchMe displays, with one iteration every INTERVAL_TIME_TOUCHME ms. Front
    ''' keys are single-bit values compared for equality, so a combination of keys matches no
    ''' branch. Routing keys are turned into single or double clicks. While a cursor is shown, the
    ''' current window is redrawn every 500 ms with the cursor toggled. Exceptions inside an
    ''' iteration are swallowed and the loop goes on; the outer Try ends the thread only on an
    ''' exception outside that inner block.
    ''' </summary>
    Public Sub ThreadTaskTouchMeBraille()
        Dim tasto As Integer, tastoCR As Integer
        Try
            Dim tempoLampeggio As Integer = 0
            Dim bCursoreVisibile As Boolean = True
            Dim tempoClick As Integer = 0
            Dim ultimoTastoCR As Integer = -1
            ' The thread does nothing unless the display was classified as TouchMe, so it exits at
            ' once if started for another type.
            If Common.tipoRigaBraille = "TouchMe" Then
                Do
                    Try
                    If GetBrailleKey(tasto, tastoCR) Then
                        If tasto > 0 Then
                            If tasto = 1 Then
                                SyncLock lockBufferBraille
                                ' With a cursor shown, this key moves the caret up in the focused
                                ' application instead of paging.
                                If bCursorBraille Then
                                    SendKeys.SendWait("{UP}")
                                ElseIf ibufferBraillePosition - Common.lenRigaBraille >= 0 Then
                                    ibufferBraillePosition = ibufferBraillePosition - Common.lenRigaBraille
                                    If ibufferBraillePosition < 0 Then
                                        ibufferBraillePosition = 0
                                    End If
                                    Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                                    If riga.Length > Common.lenRigaBraille Then
                                        riga = Left(riga, Common.lenRigaBraille)
                                    End If
                                    BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                                End If
                                End SyncLock
                            ElseIf tasto = 2 Then
                                SendKeys.SendWait("{UP}")
                            ElseIf tasto = 4 Then
                                SendKeys.SendWait("{DOWN}")
                            ElseIf tasto = 8 Then
                                ' During a presentation, the Common.PC_PRESENTAZIONE setting
                                ' switches keys 8, 16, 32 and 64 to F5, the SendKeys Ctrl code
                                ' "^", and Left and Right. Otherwise they send Enter, Esc and the
                                ' SendKeys Alt code "%".
                                If Common.gbPresentazioneInCorso Then
                                    If Common.PC_PRESENTAZIONE Then
                                        SendKeys.SendWait("{F5}")
                                    Else
                                        SendKeys.SendWait("{ENTER}")
                                    End If
                                Else
                                    SendKeys.SendWait("{ENTER}")
                                End If
                            ElseIf tasto = 16 Then
                                If Common.gbPresentazioneInCorso Then
                                    If Common.PC_PRESENTAZIONE Then
                                        SendKeys.SendWait("^")
                                    Else
                                        SendKeys.SendWait("{ESC}")
                                    End If
                                Else
                                    SendKeys.SendWait("{ESC}")
                                End If
                            ElseIf tasto = 32 Then
                                If Common.gbPresentazioneInCorso Then
                                    If Common.PC_PRESENTAZIONE Then
                                        SendKeys.SendWait("{LEFT}")
                                    Else
                                        SendKeys.SendWait("%")
                                    End If
                                Else
                                    SendKeys.SendWait("%")
                                End If
                            ElseIf tasto = 64 Then
                                If Common.gbPresentazioneInCorso Then
                                    If Common.PC_PRESENTAZIONE Then
                                        SendKeys.SendWait("{RIGHT}")
                                    Else
                                        SendKeys.SendWait("%")
                                    End If
                                Else
                                    SendKeys.SendWait("%")
                                End If
                            ElseIf tasto = 128 Then
                                SyncLock lockBufferBraille
                                If bCursorBraille Then
                                    SendKeys.SendWait("{DOWN}")
                                ElseIf ibufferBraillePosition + Common.lenRigaBraille <= sbufferBraille.Length - 1 Then
                                    ibufferBraillePosition = ibufferBraillePosition + Common.lenRigaBraille
                                    Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                                    If riga.Length > Common.lenRigaBraille Then
                                        riga = Left(riga, Common.lenRigaBraille)
                                    End If
                                    BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                                End If
                                End SyncLock
                            End If
                        ElseIf tastoCR > 0 Then
                            ' Routing keys are forwarded only while a cursor is shown; otherwise
                            ' the value is just recorded.
                            TastoCRPremuto = tastoCR
                            If bCursorBraille Then
                                Dim bDoppioClick As Boolean = False
                                ' The same routing key pressed again within 500 ms of the previous
                                ' click counts as a double click. tempoClick is reset on every
                                ' click but ultimoTastoCR is not, so a third quick press of that
                                ' key is another double click. A different key, or a press after
                                ' 500 ms, gives a single click.
                                If ultimoTastoCR = TastoCRPremuto Then
                                    If tempoClick >= 0 And tempoClick <= 500 Then
                                        DoubleClickCR()
                                        tempoClick = 0
                                        bDoppioClick = True
                                    End If
                                Else
                                    ultimoTastoCR = TastoCRPremuto
                                    tempoClick = 0
                                End If
                                If Not bDoppioClick Then
                                    SingleClickCR()
                                    tempoClick = 0
                                End If
                            End If
                        Else
                            TastoCRPremuto = -1
                        End If
                    End If
                    ' The blink counter advances only while a cursor is shown and blinking is
                    ' enabled. Each toggle redraws the current window; when the cursor is hidden,
                    ' String2Braille still marks the selection, so only the cursor cell flashes.
                    If bCursorBraille AndAlso Common.cursorBrailleBlinking Then
                        tempoLampeggio += INTERVAL_TIME_TOUCHME
                        If tempoLampeggio = BLINKING_TIME_TOUCHME Then
                            SyncLock lockBufferBraille
                            Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                            If riga.Length > Common.lenRigaBraille Then
                                riga = Left(riga, Common.lenRigaBraille)
                            End If
                            bCursoreVisibile = Not bCursoreVisibile
                            tempoLampeggio = 0
                            BrailleOutStringNavigation(riga, riga.Length, bCursoreVisibile, iCursorBraillePosition, iStartSel, iEndSel)
                            End SyncLock
                        End If
                    End If
                    Catch ex As Exception
                    End Try
                    ' VB's default overflow checking would throw once the click counter passes
                    ' Integer.MaxValue. The Catch restarts the counter at 0 instead of ending the
                    ' loop.
                    Try
                        tempoClick += INTERVAL_TIME_TOUCHME
                    Catch ex As Exception
                        tempoClick = 0
                    End Try
                    Threading.Thread.Sleep(INTERVAL_TIME_TOUCHME)
                Loop
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes the driver session, then aborts whichever thread trd holds. Any exception from either
    ''' step, including from Abort, is swallowed.
    ''' </summary>
    Public Sub shutDownTouchMeBraille()
        Try
            BrailleClose()
            If trd IsNot Nothing Then
                trd.Abort()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "LUCE"

    ''' <summary>
    ''' Opens a Luce display on the USB port type with a fixed port number of 1. Unlike the TouchMe
    ''' paths it does not check the cell count, so any successful open starts the Luce thread with
    ''' whatever width the driver reports.
    ''' </summary>
    Public Function searchLuceBrailleUSB() As Boolean
        Dim numCelle As Integer, numTasti As Integer
        Common.portType = Common.PORT_TYPE_DEFAULT_USB
        Dim numPorta As Integer = 1
        Try
            Common.Log("Check Luce on usb port")
            If BrailleOpen(Common.portType, numPorta) Then
                GetBrailleDisplayInfo(numCelle, numTasti)
                Common.useBraille = True
                Common.tipoRigaBraille = "Luce Braille"
                Common.nomeRigaBraille = "Luce Braille"
                Common.lenRigaBraille = numCelle
                Common.commPort = Common.COMMPORT_DEFAULT
                trd = New Threading.Thread(AddressOf ThreadTaskLuceBraille)
                trd.IsBackground = True
                trd.Start()
                Return True
            End If
        Catch ex As Exception
            Common.useBraille = False
            Return False
        End Try
        Common.useBraille = False
        Return False
    End Function

    ''' <summary>
    ''' Polling loop for Luce displays, one iteration every INTERVAL_TIME_LUCE ms. Values from 16384
    ''' upward are matched one by one to actions, and any other value up to 65280 is decoded as a
    ''' Perkins chord from bits 8–15. Routing and blinking work as on TouchMe, except that the blink
    ''' test uses &gt;=. This loop has no Try around its body.
    ''' </summary>
    Public Sub ThreadTaskLuceBraille()
        Dim tasto As Integer, tastoCR As Integer
        Dim tempoLampeggio As Integer = 0
        Dim bCursoreVisibile As Boolean = True
        Dim tempoClick As Integer = 0
        Dim ultimoTastoCR As Integer = -1
        If Common.tipoRigaBraille = "Luce Braille" Then
            Do
                If GetBrailleKey(tasto, tastoCR) Then
                    If tasto > 0 Then
                        ' The page keys behave as on TouchMe: arrow keys when a cursor is shown,
                        ' otherwise a window back or forward within sbufferBraille.
                        If tasto = 262144 Then
                            SyncLock lockBufferBraille
                            If bCursorBraille Then
                                SendKeys.SendWait("{UP}")
                            ElseIf ibufferBraillePosition - Common.lenRigaBraille >= 0 Then
                                ibufferBraillePosition = ibufferBraillePosition - Common.lenRigaBraille
                                If ibufferBraillePosition < 0 Then
                                    ibufferBraillePosition = 0
                                End If
                                Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                                If riga.Length > Common.lenRigaBraille Then
                                    riga = Left(riga, Common.lenRigaBraille)
                                End If
                                BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                            End If
                            End SyncLock
                        ElseIf tasto = 524288 Then
                            SyncLock lockBufferBraille
                            If bCursorBraille Then
                                SendKeys.SendWait("{DOWN}")
                            ElseIf sbufferBraille IsNot Nothing AndAlso ibufferBraillePosition + Common.lenRigaBraille <= sbufferBraille.Length - 1 Then
                                ibufferBraillePosition = ibufferBraillePosition + Common.lenRigaBraille
                                Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                                If riga.Length > Common.lenRigaBraille Then
                                    riga = Left(riga, Common.lenRigaBraille)
                                End If
                                BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                            End If
                            End SyncLock
                        ElseIf tasto = 16777216 Or tasto = 536870912 Then
                            SendKeys.SendWait("{DOWN}")
                        ElseIf tasto = 8388608 Or tasto = 268435456 Then
                            SendKeys.SendWait("{UP}")
                        ElseIf tasto = 4194304 Or tasto = 134217728 Then
                            SendKeys.SendWait("{RIGHT}")
                        ElseIf tasto = 2097152 Or tasto = 67108864 Then
                            SendKeys.SendWait("{LEFT}")
                        ElseIf tasto = 1048576 Then
                            SendKeys.SendWait("{ESC}")
                        ElseIf tasto = 33554432 Then
                            SendKeys.SendWait("{ENTER}")
                        ElseIf tasto = 131072 Then
                            SendKeys.SendWait(" ")
                        ElseIf tasto = 65536 Then
                            SendKeys.SendWait("%")
                        ElseIf tasto = 16384 Then
                            SendKeys.SendWait("{BACKSPACE}")
                        ElseIf tasto = 32768 Then
                            SendKeys.SendWait("{ENTER}")
                        ElseIf tasto <= 65280 Then
                            LuceKeys = GetKeysFromSum(tasto)
                            SimulaCarattereLuce(LuceKeys)
                            ' Blocks polling for 600 ms after each typed chord.
                            Threading.Thread.Sleep(600)
                        End If
                    ElseIf tastoCR > 0 Then
                        TastoCRPremuto = tastoCR
                        If bCursorBraille Then
                            Dim bDoppioClick As Boolean = False
                            If ultimoTastoCR = TastoCRPremuto Then
                                If tempoClick >= 0 And tempoClick <= 500 Then
                                    DoubleClickCR()
                                    tempoClick = 0
                                    bDoppioClick = True
                                End If
                            Else
                                ultimoTastoCR = TastoCRPremuto
                                tempoClick = 0
                            End If
                            If Not bDoppioClick Then
                                SingleClickCR()
                                tempoClick = 0
                            End If
                        End If
                    Else
                        TastoCRPremuto = -1
                    End If
                End If
                If bCursorBraille AndAlso Common.cursorBrailleBlinking Then
                    tempoLampeggio += INTERVAL_TIME_LUCE
                    ' With 200 ms ticks the counter reads 200, 400, 600, so >= fires on the third
                    ' tick and toggles every 600 ms.
                    If tempoLampeggio >= BLINKING_TIME_LUCE Then
                        SyncLock lockBufferBraille
                        Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                        If riga.Length > Common.lenRigaBraille Then
                            riga = Left(riga, Common.lenRigaBraille)
                        End If
                        bCursoreVisibile = Not bCursoreVisibile
                        tempoLampeggio = 0
                        BrailleOutStringNavigation(riga, riga.Length, bCursoreVisibile, iCursorBraillePosition, iStartSel, iEndSel)
                        End SyncLock
                    End If
                End If
                Try
                    tempoClick += INTERVAL_TIME_LUCE
                Catch ex As Exception
                    tempoClick = 0
                End Try
                Threading.Thread.Sleep(INTERVAL_TIME_LUCE)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Turns a Luce key value into eight dot flags taken from bits 8–15. The value is written in
    ''' binary, left-padded to 16 digits, and cut to its first eight digits (bits 15..8). Walking
    ''' those from the right gives element 0 for bit 8 up to element 7 for bit 15. For example, 768
    ''' becomes "0000001100000000", then "00000011", so elements 0 and 1 are set and the dots are
    ''' "12". Values with no bits in 8–15 give all zeros.
    ''' </summary>
    Private Function GetKeysFromSum(somma As Integer) As Byte()
        Dim tasti(7) As Byte
        ' Values above 65280 (&HFF00, all eight bits) return all zeros, which decode to a space in
        ' both character tables.
        If somma > 65280 Then
            Return tasti
        Else
            Dim binario As String = Convert.ToString(somma, 2)
            Dim indice As Integer
            If binario.Length < 16 Then
                For i As Integer = 0 To 16 - binario.Length - 1
                    binario = "0" & binario
                Next
            End If
            binario = binario.Substring(0, 8)
            indice = 0
            For bit As Integer = 7 To 0 Step -1
                If binario.Substring(bit, 1) = "1" Then
                    tasti(indice) = 1
                End If
                indice += 1
            Next
            Return tasti
        End If
    End Function

    ''' <summary>
    ''' Same shutdown as for TouchMe, since both families share BrailleClose and trd.
    ''' </summary>
    Public Sub shutDownLuceBraille()
        Try
            BrailleClose()
            If trd IsNot Nothing Then
                trd.Abort()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the dot string in ascending order from the eight flags and looks it up in the table
    ''' chosen by Common.brailleType and the user and music settings. A match is typed into the
    ''' active application. With a braille type other than 6 or 8, or dots found in no row, nothing
    ''' is sent. Each send is wrapped in its own Try, and failures are logged without stopping the
    ''' thread.
    ''' </summary>
    Private Sub SimulaCarattereLuce(elencoTastiPremuti As Byte())
        Dim punti As String = ""
        If elencoTastiPremuti(0) = 1 Then
            punti &= "1"
        End If
        If elencoTastiPremuti(1) = 1 Then
            punti &= "2"
        End If
        If elencoTastiPremuti(2) = 1 Then
            punti &= "3"
        End If
        If elencoTastiPremuti(3) = 1 Then
            punti &= "4"
        End If
        If elencoTastiPremuti(4) = 1 Then
            punti &= "5"
        End If
        If elencoTastiPremuti(5) = 1 Then
            punti &= "6"
        End If
        If elencoTastiPremuti(6) = 1 Then
            punti &= "7"
        End If
        If elencoTastiPremuti(7) = 1 Then
            punti &= "8"
        End If

        Dim carattere As String = ""
        ' The music table is used only for the user name and surname tested below with the music
        ' option on. Otherwise an eight-dot setting always uses the standard eight-dot table.
        If Common.brailleType = 8 Then
            If Common.gsNomeUtente.ToLower() = "utente" And Common.gsCognomeUtente.ToLower() = "esempio" Then
                If Common.gbwrite8DotsMusicBraille Then
                    For i As Integer = 0 To CInt(BrailleTableITA_8DOTS_MUSICALE.Length / 2) - 1
                        If String.Equals(BrailleTableITA_8DOTS_MUSICALE(i, 1), punti) Then
                            carattere = BrailleTableITA_8DOTS_MUSICALE(i, 0)
                            Exit For
                        End If
                    Next
                Else
                    ' Starts at row 31 to step over the leading rows with empty characters.
                    For i As Integer = 31 To CInt(BrailleTableITA_8DOTS.Length / 2) - 1
                        If String.Equals(BrailleTableITA_8DOTS(i, 1), punti) Then
                            carattere = BrailleTableITA_8DOTS(i, 0)
                            Exit For
                        End If
                    Next
                End If
            Else
                For i As Integer = 31 To CInt(BrailleTableITA_8DOTS.Length / 2) - 1
                    If String.Equals(BrailleTableITA_8DOTS(i, 1), punti) Then
                        carattere = BrailleTableITA_8DOTS(i, 0)
                        Exit For
                    End If
                Next
            End If
        ElseIf Common.brailleType = 6 Then
            For i As Integer = 0 To CInt(BrailleTableITA_6DOTS.Length / 2) - 1
                If String.Equals(BrailleTableITA_6DOTS(i, 1), punti) Then
                    carattere = BrailleTableITA_6DOTS(i, 0)
                    Exit For
                End If
            Next
        End If

        If carattere <> "" Then
            Try
                Select Case carattere
                    ' These are SendKeys special characters (Shift, Alt, Ctrl, Enter, grouping),
                    ' so they are wrapped in braces to be typed literally. For example, "+" is
                    ' sent as "{+}".
                    Case "+", "%", "^", "~", "(", ")"
                        Dim tastoSpeciale As String = "{" & carattere & "}"
                        Try
                            SendKeys.Flush()
                            SendKeys.SendWait(tastoSpeciale)
                            SendKeys.Flush()
                        Catch ex As Exception
                        End Try
                    ' These characters bypass SendKeys and go through ScriviCarattere, which hands
                    ' them to the focused control's OnScriviCarattere on the UI thread.
                    Case "#", "@", "[", "]", "{", "}"
                        Try
                            CaratterePerkins = carattere
                            ScriviCarattere()
                        Catch ex As Exception
                        End Try
                    Case Else
                        Try
                            SendKeys.Flush()
                            SendKeys.SendWait(carattere)
                            SendKeys.Flush()
                        Catch ex As Exception
                        End Try
                End Select
            Catch ex As Exception
                Common.Log(ex.StackTrace.ToString())
            End Try
        End If
    End Sub

#End Region


#Region "GENERALE"

    ''' <summary>
    ''' Delivers CaratterePerkins to the form in Common.CurrentMe. When called off the UI thread, it
    ''' re-invokes itself there through Invoke, which waits until the UI run ends. Only the first
    ''' control reference that is set, in the order rich text box, read-only rich text box, text
    ''' box, combo box, is considered. If that control lacks focus, nothing happens even when a
    ''' later one is focused.
    ''' </summary>
    Public Sub ScriviCarattere()
        Try
            If Common.CurrentMe IsNot Nothing Then
                If Common.CurrentMe.InvokeRequired Then
                    Common.CurrentMe.Invoke(New MethodInvoker(AddressOf ScriviCarattere))
                Else
                    If Common.CurrentControlRTB IsNot Nothing Then
                        If Common.CurrentControlRTB.Focused AndAlso CaratterePerkins <> "" Then
                            Common.CurrentMe.OnScriviCarattere(CaratterePerkins)
                            CaratterePerkins = ""
                        End If
                    ElseIf Common.CurrentControlRTB_ReadOnly IsNot Nothing Then
                        If Common.CurrentControlRTB_ReadOnly.Focused Then
                            Common.CurrentMe.OnCRMoveCursorRtbReadOnly(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlTB IsNot Nothing Then
                        If Common.CurrentControlTB.Focused AndAlso CaratterePerkins <> "" Then
                            Common.CurrentMe.OnScriviCarattere(CaratterePerkins)
                            CaratterePerkins = ""
                        End If
                    ElseIf Common.CurrentControlCB IsNot Nothing AndAlso Common.CurrentControlCB.Focused AndAlso CaratterePerkins <> "" Then
                        Common.CurrentMe.OnScriviCarattere(CaratterePerkins)
                        CaratterePerkins = ""
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "HIMS"

    ''' <summary>
    ''' Opens the HIMS driver over USB. A result of 0 is failure, and 1 to 4 are accepted, with 3
    ''' naming the device Braille Edge and the others Braille Sense. That name later decides how
    ''' keys 131072 to 524288 behave. No window handle is passed, and input is read by the polling
    ''' thread through GetKeyData. Any other result or an exception returns False.
    ''' </summary>
    Public Function searchHIMSBrailleUSB() As Boolean
        Common.portType = Common.PORT_TYPE_DEFAULT_USB
        Try
            Dim risultato As Integer = Open("USB", IntPtr.Zero, 0UI)
            Select Case risultato
                Case 0
                    Common.useBraille = False
                    Return False
                Case 1, 2, 3, 4
                    If risultato = 1 Or risultato = 2 Then
                        Common.nomeRigaBraille = "Braille Sense"
                    ElseIf risultato = 3 Then
                        Common.nomeRigaBraille = "Braille Edge"
                    ElseIf risultato = 4 Then
                        Common.nomeRigaBraille = "Braille Sense"
                    End If
                    Dim numCelle As Integer = GetBSCellCount()
                    Common.useBraille = True
                    Common.tipoRigaBraille = "Braille Edge, Braille Sense"
                    Common.lenRigaBraille = numCelle
                    Common.commPort = Common.COMMPORT_DEFAULT
                    trd = New Threading.Thread(AddressOf ThreadTaskHIMSBraille)
                    trd.IsBackground = True
                    trd.Start()
                    Return True
            End Select
        Catch ex As Exception
            Common.useBraille = False
            Return False
        End Try
        Common.useBraille = False
        Return False
    End Function

    ''' <summary>
    ''' Opens a HIMS display on COM port p and starts its polling thread on success. The parameter t
    ''' is not read. On an exception it shows the initialization error dialog and sets
    ''' Common.brailleError.
    ''' </summary>
    Public Function initHIMSBrailleBLUETOOTH(t As Integer, p As Integer) As Boolean
        Try
            Dim risultato As Integer
            Dim porta As String = "Com" & CStr(p)
            Common.Log("Check HIMS on port " & porta)
            If porta.Length <= 3 Then
                Common.useBraille = False
                Return False
            End If
            Dim numPorta As Integer = CInt(porta.Substring(3))
            porta = porta.ToLower()
            porta = porta.Replace("com", "")
            ' Ports above 8 use the "\\.\" device-namespace prefix, which Windows needs for COM10
            ' and higher. For example, p = 12 gives "\\.\Com12" and p = 3 gives "Com3".
            If numPorta > 8 Then
                porta = "\\.\Com" & porta
            Else
                porta = "Com" & porta
            End If
            risultato = Open(porta, IntPtr.Zero, 0UI)
            Select Case risultato
                Case 1, 2, 3, 4
                    If risultato = 1 Or risultato = 2 Or risultato = 4 Then
                        Common.nomeRigaBraille = "Braille Sense"
                    ElseIf risultato = 3 Then
                        Common.nomeRigaBraille = "Braille Edge"
                    End If
                    Dim numCelle As Integer = GetBSCellCount()
                    Common.useBraille = True
                    Common.tipoRigaBraille = "Braille Edge, Braille Sense"
                    Common.lenRigaBraille = numCelle
                    Common.commPort = numPorta
                    trd = New Threading.Thread(AddressOf ThreadTaskHIMSBraille)
                    trd.IsBackground = True
                    trd.Start()
                    Return True
            End Select
            Common.useBraille = False
            Return False
        Catch ex As Exception
            ' The dialog is modal, so the caller is held until it is closed.
            Dim frmMessaggio As New Messaggio With {.sLabel = Common.gsMsg_ErroreInizBraille}
            frmMessaggio.ShowDialog()
            Common.brailleError = True
            Common.useBraille = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tries every serial port with the HIMS driver and keeps the first one that Open accepts with
    ''' 1 to 4. The configured button port is skipped as in searchTouchMeBraille. A failed open
    ''' waits 100 ms, and an exception on a port moves on to the next. It ends with useBraille
    ''' cleared if no port succeeds.
    ''' </summary>
    Public Function searchHIMSBrailleBLUETOOTH() As Boolean
        Dim porte As String() = SerialPort.GetPortNames()
        Common.portType = Common.PORT_TYPE_DEFAULT_COM
        Dim risultato As Integer
        For i As Integer = 0 To porte.Length - 1
            Try
                Dim porta As String = porte(i)
                If (Common.MAESTRO_PLUS Or Common.MAESTRO3) AndAlso porta.ToUpper() = Common.sPortNumberButton1.ToUpper() Then
                    Threading.Thread.Sleep(100)
                    Continue For
                End If
                Common.Log("Check HIMS on port " & porta)
                If porta.Length > 3 Then
                    ' Expects names such as "COM12": the text after the third character must be
                    ' numeric, or CInt throws and the port is skipped by the Catch.
                    Dim numPorta As Integer = CInt(porta.Substring(3))
                    porta = porta.ToLower()
                    porta = porta.Replace("com", "")
                    If numPorta > 8 Then
                        porta = "\\.\Com" & porta
                    Else
                        porta = "Com" & porta
                    End If
                    risultato = Open(porta, IntPtr.Zero, 0UI)
                    Select Case risultato
                        Case 0
                            Threading.Thread.Sleep(100)
                        Case 1, 2, 3, 4
                            If risultato = 1 Or risultato = 2 Then
                                Common.nomeRigaBraille = "Braille Sense"
                            ElseIf risultato = 3 Then
                                Common.nomeRigaBraille = "Braille Edge"
                            ElseIf risultato = 4 Then
                                Common.nomeRigaBraille = "Braille Sense"
                            End If
                            Dim numCelle As Integer = GetBSCellCount()
                            Common.useBraille = True
                            Common.tipoRigaBraille = "Braille Edge, Braille Sense"
                            Common.lenRigaBraille = numCelle
                            Common.commPort = numPorta
                            trd = New Threading.Thread(AddressOf ThreadTaskHIMSBraille)
                            trd.IsBackground = True
                            trd.Start()
                            Return True
                    End Select
                End If
            Catch ex As Exception
            End Try
        Next
        Common.useBraille = False
        Return False
    End Function

    ''' <summary>
    ''' Closes the HIMS session and aborts trd, with any exception swallowed.
    ''' </summary>
    Public Sub shutDownHIMSBraille()
        Try
            Close()
            If trd IsNot Nothing Then
                trd.Abort()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records a held HIMS dot or space key. Values 1, 2, 4 … 256 map to indexes 0–8, so index 8
    ''' stands for value 256. Other values are left to HimsKeyUp.
    ''' </summary>
    Public Sub HimsKeyDown(n As Long)
        Select Case n
            Case 1
                PressedKeyList(0) = 1
            Case 2
                PressedKeyList(1) = 1
            Case 4
                PressedKeyList(2) = 1
            Case 8
                PressedKeyList(3) = 1
            Case 16
                PressedKeyList(4) = 1
            Case 32
                PressedKeyList(5) = 1
            Case 64
                PressedKeyList(6) = 1
            Case 128
                PressedKeyList(7) = 1
            Case 256
                PressedKeyList(8) = 1
        End Select
    End Sub

    ''' <summary>
    ''' Turns a completed HIMS chord into input. Indexes 0–7 give dots 1–8 in ascending order. If
    ''' index 8 (key 256) was not part of the chord, the dots are decoded to a character and typed
    ''' as in SimulaCarattereLuce. If it was, the dots choose a navigation or editing key instead.
    ''' Unmatched chords do nothing.
    ''' </summary>
    Private Sub SimulaCarattereHims(elencoTastiPremuti As Byte())
        Dim punti As String = ""
        If elencoTastiPremuti(0) = 1 Then
            punti &= "1"
        End If
        If elencoTastiPremuti(1) = 1 Then
            punti &= "2"
        End If
        If elencoTastiPremuti(2) = 1 Then
            punti &= "3"
        End If
        If elencoTastiPremuti(3) = 1 Then
            punti &= "4"
        End If
        If elencoTastiPremuti(4) = 1 Then
            punti &= "5"
        End If
        If elencoTastiPremuti(5) = 1 Then
            punti &= "6"
        End If
        If elencoTastiPremuti(6) = 1 Then
            punti &= "7"
        End If
        If elencoTastiPremuti(7) = 1 Then
            punti &= "8"
        End If

        Dim carattere As String
        If elencoTastiPremuti(8) = 0 Then
            carattere = ""
            If Common.brailleType = 8 Then
                If Common.gsNomeUtente.ToLower() = "utente" And Common.gsCognomeUtente.ToLower() = "esempio" Then
                    If Common.gbwrite8DotsMusicBraille Then
                        For i As Integer = 0 To CInt(BrailleTableITA_8DOTS_MUSICALE.Length / 2) - 1
                            If String.Equals(BrailleTableITA_8DOTS_MUSICALE(i, 1), punti) Then
                                carattere = BrailleTableITA_8DOTS_MUSICALE(i, 0)
                                Exit For
                            End If
                        Next
                    Else
                        For i As Integer = 31 To CInt(BrailleTableITA_8DOTS.Length / 2) - 1
                            If String.Equals(BrailleTableITA_8DOTS(i, 1), punti) Then
                                carattere = BrailleTableITA_8DOTS(i, 0)
                                Exit For
                            End If
                        Next
                    End If
                Else
                    For i As Integer = 31 To CInt(BrailleTableITA_8DOTS.Length / 2) - 1
                        If String.Equals(BrailleTableITA_8DOTS(i, 1), punti) Then
                            carattere = BrailleTableITA_8DOTS(i, 0)
                            Exit For
                        End If
                    Next
                End If
            ElseIf Common.brailleType = 6 Then
                For i As Integer = 0 To CInt(BrailleTableITA_6DOTS.Length / 2) - 1
                    If String.Equals(BrailleTableITA_6DOTS(i, 1), punti) Then
                        carattere = BrailleTableITA_6DOTS(i, 0)
                        Exit For
                    End If
                Next
            End If

            If carattere <> "" Then
                Try
                    Select Case carattere
                        ' Unlike the Luce path, "^" is not sent through SendKeys here but goes
                        ' with the ScriviCarattere group.
                        Case "+", "%", "~", "(", ")"
                            Dim tastoSpeciale As String = "{" & carattere & "}"
                            Try
                                SendKeys.Flush()
                                Application.DoEvents()
                                SendKeys.SendWait(tastoSpeciale)
                                Application.DoEvents()
                                SendKeys.Flush()
                                Application.DoEvents()
                            Catch ex As Exception
                            End Try
                        Case "#", "@", "^", "[", "]", "{", "}"
                            Try
                                CaratterePerkins = carattere
                                ScriviCarattere()
                                Application.DoEvents()
                            Catch ex As Exception
                            End Try
                        Case Else
                            Try
                                SendKeys.Flush()
                                Application.DoEvents()
                                SendKeys.SendWait(carattere)
                                Application.DoEvents()
                                SendKeys.Flush()
                                Application.DoEvents()
                            Catch ex As Exception
                            End Try
                    End Select
                    Application.DoEvents()
                    Application.DoEvents()
                Catch ex As Exception
                    Common.Log(ex.StackTrace.ToString())
                End Try
            End If
        Else
            ' Command chords with key 256 held. For example, key 256 with dots 1 and 3 gives "13"
            ' and sends Home, and "134" sends the SendKeys Alt code. If dots 7 or 8 were also
            ' held, the string no longer matches any case.
            Select Case punti
                Case "134"
                    SendKeys.SendWait("%")
                Case "136"
                    SendKeys.SendWait("{CAPSLOCK}")
                Case "46"
                    SendKeys.SendWait("{END}")
                Case "456"
                    SendKeys.SendWait("^{END}")
                Case "13"
                    SendKeys.SendWait("{HOME}")
                Case "123"
                    SendKeys.SendWait("^{HOME}")
                Case "3"
                    SendKeys.SendWait("{LEFT}")
                Case "2"
                    SendKeys.SendWait("^{LEFT}")
                Case "6"
                    SendKeys.SendWait("{RIGHT}")
                Case "5"
                    SendKeys.SendWait("^{RIGHT}")
                Case "126"
                    SendKeys.SendWait("{PGUP}")
                Case "1"
                    SendKeys.SendWait("{UP}")
                Case "23"
                    SendKeys.SendWait("^{UP}")
                Case "345"
                    SendKeys.SendWait("{PGDN}")
                Case "4"
                    SendKeys.SendWait("{DOWN}")
                Case "56"
                    SendKeys.SendWait("^{DOWN}")
                Case "15"
                    SendKeys.SendWait("{ESC}")
                Case "24"
                    SendKeys.SendWait("{INS}")
                Case "145"
                    SendKeys.SendWait("{DEL}")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Handles a HIMS key release. For keys 1 to 256 it clears the held flag, adds the key to
    ''' ReleasedKeyList, and only when no key is still held decodes the gathered chord and clears
    ''' the list. For example: press 1, press 2, release 1 (2 still held, so wait), release 2, and
    ''' the chord is dots "12". Keys from 512 up act at once on release and take no part in chords.
    ''' </summary>
    Public Sub HimsKeyUp(n As Long)
        Dim bTuttiRilasciati As Boolean = True
        Dim i As Integer
        Select Case n
            Case 1
                PressedKeyList(0) = 0
                ReleasedKeyList(0) = 1
                ' Any key still held postpones decoding, so the chord is the union of everything
                ' pressed since the last full release.
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    SimulaCarattereHims(ReleasedKeyList)
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 2
                PressedKeyList(1) = 0
                ReleasedKeyList(1) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    SimulaCarattereHims(ReleasedKeyList)
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 4
                PressedKeyList(2) = 0
                ReleasedKeyList(2) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    SimulaCarattereHims(ReleasedKeyList)
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 8
                PressedKeyList(3) = 0
                ReleasedKeyList(3) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    SimulaCarattereHims(ReleasedKeyList)
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 16
                PressedKeyList(4) = 0
                ReleasedKeyList(4) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    SimulaCarattereHims(ReleasedKeyList)
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 32
                PressedKeyList(5) = 0
                ReleasedKeyList(5) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    SimulaCarattereHims(ReleasedKeyList)
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 64
                PressedKeyList(6) = 0
                ReleasedKeyList(6) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    ' Key 64 released on its own sends Backspace instead of dot 7. With other
                    ' keys, such as indexes 0 and 6, it decodes as "17", which is "A" in the
                    ' eight-dot table and matches nothing in the six-dot table.
                    Dim bSoloBackspace As Boolean = True
                    For i = 0 To 8
                        If i <> 6 AndAlso ReleasedKeyList(i) = 1 Then
                            bSoloBackspace = False
                            Exit For
                        End If
                    Next
                    If bSoloBackspace Then
                        SendKeys.SendWait("{BACKSPACE}")
                    Else
                        SimulaCarattereHims(ReleasedKeyList)
                    End If
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 128
                PressedKeyList(7) = 0
                ReleasedKeyList(7) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    ' Key 128 on its own sends Enter instead of dot 8.
                    Dim bSoloInvio As Boolean = True
                    For i = 0 To 8
                        If i <> 7 AndAlso ReleasedKeyList(i) = 1 Then
                            bSoloInvio = False
                            Exit For
                        End If
                    Next
                    If bSoloInvio Then
                        SendKeys.SendWait("{ENTER}")
                    Else
                        SimulaCarattereHims(ReleasedKeyList)
                    End If
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 256
                PressedKeyList(8) = 0
                ReleasedKeyList(8) = 1
                For i = 0 To 8
                    If PressedKeyList(i) = 1 Then
                        bTuttiRilasciati = False
                        Exit For
                    End If
                Next
                If bTuttiRilasciati Then
                    ' Key 256 on its own sends a space. The command branch would find no case for
                    ' empty dots and do nothing.
                    Dim bSoloSpazio As Boolean = True
                    For i = 0 To 8
                        If i <> 8 AndAlso ReleasedKeyList(i) = 1 Then
                            bSoloSpazio = False
                            Exit For
                        End If
                    Next
                    If bSoloSpazio Then
                        SendKeys.SendWait(" ")
                    Else
                        SimulaCarattereHims(ReleasedKeyList)
                    End If
                    For i = 0 To 8
                        ReleasedKeyList(i) = 0
                    Next
                End If
            Case 512
                SendKeys.SendWait("{ESC}")
            Case 2048
                SendKeys.SendWait("^")
            Case 4096
                SendKeys.SendWait("%")
            Case 65536
                SendKeys.SendWait("{UP}")
            Case 131072
                ' The next three keys depend on Common.nomeRigaBraille. On a Sense, 131072 sends
                ' Down and 262144 and 524288 page back and forward. On an Edge, 131072 and 262144
                ' page back and forward and 524288 sends Down. Paging follows the same rules as on
                ' TouchMe, including arrow keys while a cursor is shown.
                SyncLock lockBufferBraille
                If Common.nomeRigaBraille = "Braille Sense" Then
                    SendKeys.SendWait("{DOWN}")
                ElseIf Common.nomeRigaBraille = "Braille Edge" Then
                    If bCursorBraille Then
                        SendKeys.SendWait("{UP}")
                    ElseIf ibufferBraillePosition - Common.lenRigaBraille >= 0 Then
                        ibufferBraillePosition = ibufferBraillePosition - Common.lenRigaBraille
                        If ibufferBraillePosition < 0 Then
                            ibufferBraillePosition = 0
                        End If
                        Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                        If riga.Length > Common.lenRigaBraille Then
                            riga = Left(riga, Common.lenRigaBraille)
                        End If
                        BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                    End If
                End If
                End SyncLock
            Case 262144
                SyncLock lockBufferBraille
                If Common.nomeRigaBraille = "Braille Sense" Then
                    If bCursorBraille Then
                        SendKeys.SendWait("{UP}")
                    ElseIf ibufferBraillePosition - Common.lenRigaBraille >= 0 Then
                        ibufferBraillePosition = ibufferBraillePosition - Common.lenRigaBraille
                        If ibufferBraillePosition < 0 Then
                            ibufferBraillePosition = 0
                        End If
                        Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                        If riga.Length > Common.lenRigaBraille Then
                            riga = Left(riga, Common.lenRigaBraille)
                        End If
                        BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                    End If
                ElseIf Common.nomeRigaBraille = "Braille Edge" Then
                    If bCursorBraille Then
                        SendKeys.SendWait("{DOWN}")
                    ElseIf ibufferBraillePosition + Common.lenRigaBraille <= sbufferBraille.Length - 1 Then
                        ibufferBraillePosition = ibufferBraillePosition + Common.lenRigaBraille
                        Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                        If riga.Length > Common.lenRigaBraille Then
                            riga = Left(riga, Common.lenRigaBraille)
                        End If
                        BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                    End If
                End If
                End SyncLock
            Case 524288
                SyncLock lockBufferBraille
                If Common.nomeRigaBraille = "Braille Sense" Then
                    If bCursorBraille Then
                        SendKeys.SendWait("{DOWN}")
                    ElseIf ibufferBraillePosition + Common.lenRigaBraille <= sbufferBraille.Length - 1 Then
                        ibufferBraillePosition = ibufferBraillePosition + Common.lenRigaBraille
                        Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                        If riga.Length > Common.lenRigaBraille Then
                            riga = Left(riga, Common.lenRigaBraille)
                        End If
                        BrailleOutStringNavigation(riga, riga.Length, False, 0, -1, -1)
                    End If
                ElseIf Common.nomeRigaBraille = "Braille Edge" Then
                    SendKeys.SendWait("{DOWN}")
                End If
                End SyncLock
            Case 1048576
                SendKeys.SendWait("+")
            Case 2097152
                SendKeys.SendWait("{INS}")
            Case 16777216
                SendKeys.SendWait("{UP}")
            Case 33554432
                SendKeys.SendWait("{DOWN}")
            Case 67108864
                SendKeys.SendWait("{LEFT}")
            Case 134217728
                SendKeys.SendWait("{RIGHT}")
            Case 268435456
                SendKeys.SendWait("{UP}")
            Case 536870912
                SendKeys.SendWait("{DOWN}")
            Case 1073741824
                SendKeys.SendWait("{LEFT}")
            ' n comes from an Int32 widened to Long, so a value with bit 31 set arrives
            ' sign-extended as a negative number. Both spellings are listed to catch it either
            ' way.
            Case 2147483648L, -2147483648L
                SendKeys.SendWait("{RIGHT}")
        End Select
    End Sub

    ''' <summary>
    ''' Polling loop for HIMS displays, one iteration every INTERVAL_TIME_HIMS ms. Routing events
    ''' become single or double clicks as on TouchMe. Key-down and key-up events go to HimsKeyDown
    ''' and HimsKeyUp, so in this code the chord arrays are touched only by this thread. The whole
    ''' iteration, sleep included, is inside a Try, so an exception skips the rest of that
    ''' iteration.
    ''' </summary>
    Public Sub ThreadTaskHIMSBraille()
        Dim tempoLampeggio As Integer = 0
        Dim bCursoreVisibile As Boolean = True
        Dim tempoClick As Integer = 0
        Dim ultimoTastoCR As Integer = -1
        Dim wParam As IntPtr, lParam As IntPtr
        If Common.tipoRigaBraille = "Braille Edge, Braille Sense" Then
            Do
                Try
                    If GetKeyData(wParam, lParam) Then
                        Dim tipoEvento As Long = CLng(wParam)
                        Dim datoEvento As Long = CLng(lParam)
                        If tipoEvento = 0 Then
                            ' The event data is shifted by one, so routing data 0 is stored as 1
                            ' in TastoCRPremuto.
                            TastoCRPremuto = CInt(datoEvento + 1)
                            If bCursorBraille Then
                                Dim bDoppioClick As Boolean = False
                                If ultimoTastoCR = TastoCRPremuto Then
                                    If tempoClick >= 0 And tempoClick <= 500 Then
                                        DoubleClickCR()
                                        tempoClick = 0
                                        bDoppioClick = True
                                    End If
                                Else
                                    ultimoTastoCR = TastoCRPremuto
                                    tempoClick = 0
                                End If
                                If Not bDoppioClick Then
                                    SingleClickCR()
                                    tempoClick = 0
                                End If
                            End If
                        ElseIf tipoEvento = 1 Then
                            HimsKeyDown(datoEvento)
                        ElseIf tipoEvento = 2 Then
                            HimsKeyUp(datoEvento)
                        End If
                    End If
                    If bCursorBraille AndAlso Common.cursorBrailleBlinking Then
                        tempoLampeggio += INTERVAL_TIME_HIMS
                        ' With 50 ms ticks the counter hits 500 after 10 iterations and the cursor
                        ' toggles.
                        If tempoLampeggio = BLINKING_TIME_HIMS Then
                            SyncLock lockBufferBraille
                            Dim riga As String = sbufferBraille.Substring(ibufferBraillePosition)
                            If riga.Length > Common.lenRigaBraille Then
                                riga = Left(riga, Common.lenRigaBraille)
                            End If
                            bCursoreVisibile = Not bCursoreVisibile
                            tempoLampeggio = 0
                            BrailleOutStringNavigation(riga, riga.Length, bCursoreVisibile, iCursorBraillePosition, iStartSel, iEndSel)
                            End SyncLock
                        End If
                    End If
                    Try
                        tempoClick += INTERVAL_TIME_HIMS
                    Catch ex As Exception
                        tempoClick = 0
                    End Try
                    Threading.Thread.Sleep(INTERVAL_TIME_HIMS)
                Catch ex As Exception
                End Try
            Loop
        End If
    End Sub

#End Region


#Region "GENERALE"

    ''' <summary>
    ''' Packs eight dot flags into one cell byte, with dot n in bit n-1. For example, "b" (dots 1
    ''' and 2) gives 1 + 2 = 3, and "g" (1, 2, 4, 5) gives 1 + 2 + 8 + 16 = 27. Each argument must
    ''' be 0 or 1, or the sum can pass 255 and CByte throws.
    ''' </summary>
    Public Function ConvertPointsToBraillePattern(Optional punto1 As Byte = 0, Optional punto2 As Byte = 0, Optional punto3 As Byte = 0, Optional punto4 As Byte = 0, Optional punto5 As Byte = 0, Optional punto6 As Byte = 0, Optional punto7 As Byte = 0, Optional punto8 As Byte = 0) As Byte
        Return CByte(punto1 * 1 + punto2 * 2 + punto3 * 4 + punto4 * 8 + punto5 * 16 + punto6 * 32 + punto7 * 64 + punto8 * 128)
    End Function

    ''' <summary>
    ''' Finds the dots for one character in the same table the decoders would use and packs them
    ''' into a cell byte. A character found in no row gives empty dots and a blank cell. For a
    ''' cursor or a selected cell, dots 7 and 8 are added when missing. Rows are searched in order
    ''' and the first match wins.
    ''' </summary>
    Public Function Char2Pattern(car As Char, Optional cursor As Boolean = False, Optional selected As Boolean = False) As Byte
        Dim punti As String = ""
        If Common.brailleType = 8 Then
            If Common.gsNomeUtente.ToLower() = "utente" And Common.gsCognomeUtente.ToLower() = "esempio" Then
                If Common.gbwrite8DotsMusicBraille Then
                    For i As Integer = 0 To CInt(BrailleTableITA_8DOTS_MUSICALE.Length / 2) - 1
                        If String.Equals(BrailleTableITA_8DOTS_MUSICALE(i, 0), CStr(car)) Then
                            punti = BrailleTableITA_8DOTS_MUSICALE(i, 1)
                            Exit For
                        End If
                    Next
                Else
                    For i As Integer = 31 To CInt(BrailleTableITA_8DOTS.Length / 2) - 1
                        If String.Equals(BrailleTableITA_8DOTS(i, 0), CStr(car)) Then
                            punti = BrailleTableITA_8DOTS(i, 1)
                            Exit For
                        End If
                    Next
                End If
            Else
                For i As Integer = 31 To CInt(BrailleTableITA_8DOTS.Length / 2) - 1
                    If String.Equals(BrailleTableITA_8DOTS(i, 0), CStr(car)) Then
                        punti = BrailleTableITA_8DOTS(i, 1)
                        Exit For
                    End If
                Next
            End If
        ElseIf Common.brailleType = 6 Then
            For i As Integer = 0 To CInt(BrailleTableITA_6DOTS.Length / 2) - 1
                If String.Equals(BrailleTableITA_6DOTS(i, 0), CStr(car)) Then
                    punti = BrailleTableITA_6DOTS(i, 1)
                    Exit For
                End If
            Next
        End If

        Dim bPunto7 As Boolean = False
        Dim bPunto8 As Boolean = False
        Dim p1 As Byte = 0
        Dim p2 As Byte = 0
        Dim p3 As Byte = 0
        Dim p4 As Byte = 0
        Dim p5 As Byte = 0
        Dim p6 As Byte = 0
        Dim p7 As Byte = 0
        Dim p8 As Byte = 0
        ' Each digit is tested with Contains, so unlike the decoders this direction does not
        ' depend on digit order.
        If punti.Contains("1") Then
            p1 = 1
        End If
        If punti.Contains("2") Then
            p2 = 1
        End If
        If punti.Contains("3") Then
            p3 = 1
        End If
        If punti.Contains("4") Then
            p4 = 1
        End If
        If punti.Contains("5") Then
            p5 = 1
        End If
        If punti.Contains("6") Then
            p6 = 1
        End If
        If punti.Contains("7") Then
            p7 = 1
            bPunto7 = True
        End If
        If punti.Contains("8") Then
            p8 = 1
            bPunto8 = True
        End If
        Dim pattern As Byte = ConvertPointsToBraillePattern(p1, p2, p3, p4, p5, p6, p7, p8)
        ' Dots 7 and 8 are added only when not already present, which keeps the byte within 255
        ' for CByte. For example, "a" (1) becomes 1 + 64 + 128 = 193, and "A" in eight-dot (1 and
        ' 7) gets only +128, which also gives 193. Cursor and selection produce the same pattern.
        If (cursor Or selected) And Not bPunto7 Then
            pattern = CByte(pattern + 64)
        End If
        If (cursor Or selected) And Not bPunto8 Then
            pattern = CByte(pattern + 128)
        End If
        Return pattern
    End Function

    ''' <summary>
    ''' Renders the start of a string into exactly Common.lenRigaBraille cells and returns that
    ''' count in lenBraille. Positions past the string are padded with spaces, which become blank
    ''' cells. The cursor cell, when enabled, uses the cursor pattern. Every other cell is then
    ''' recomputed with selection marks for positions from startSel through endSel, but only when
    ''' both bounds differ from -1.
    ''' </summary>
    Public Sub String2Braille(stringa As String, numcar As Integer, ByRef braille As Byte(), ByRef lenBraille As Integer, cursor As Boolean, Optional cursorPos As Integer = 0, Optional startSel As Integer = -1, Optional endSel As Integer = -1)
        ' The caller's array is resized to one cell per display position, whatever size it had
        ' before.
        ReDim Preserve braille(Common.lenRigaBraille - 1)
        Dim i As Integer
        Dim carattere As Char
        Dim lunghezza As Integer = Common.lenRigaBraille
        For i = 0 To Common.lenRigaBraille - 1
            ' For example, with 40 cells and the text "ciao", cells 0–3 hold the letters and cells
            ' 4–39 hold spaces.
            If i <= Len(stringa) - 1 Then
                carattere = stringa(i)
            Else
                carattere = " "c
            End If
            Dim bCursore As Boolean = False
            If cursor Then
                If i = cursorPos Then
                    bCursore = True
                    braille(i) = Char2Pattern(carattere, True, False)
                Else
                    braille(i) = Char2Pattern(carattere, False, False)
                End If
            End If
            ' Runs for every cell except the cursor cell. When the cursor is enabled, this
            ' overwrites the pattern just set above, so selection marks take effect on those
            ' cells.
            If Not bCursore Then
                If Not (startSel = -1) And Not (endSel = -1) Then
                    If i >= startSel And i <= endSel Then
                        braille(i) = Char2Pattern(carattere, False, True)
                    Else
                        braille(i) = Char2Pattern(carattere, False, False)
                    End If
                Else
                    braille(i) = Char2Pattern(carattere, False, False)
                End If
            End If
        Next
        lenBraille = lunghezza
    End Sub

    ''' <summary>
    ''' Main output entry. It stores the text, cursor and selection as the new paging and blink
    ''' state, resets paging to the first window, and sends that window to the device family in
    ''' Common.tipoRigaBraille. It does nothing while Common.useBraille is False, and it swallows
    ''' any exception.
    ''' </summary>
    Public Sub BrailleOutString(stringa As String, lenstringa As Integer, Optional cursor As Boolean = False, Optional curPos As Integer = 0, Optional startSel As Integer = -1, Optional endSel As Integer = -1)
        Dim celle() As Byte
        Dim lenCelle As Integer
        Try
            If Common.useBraille Then
                ' The state is updated under the lock the polling threads use, so their next page
                ' or blink reads a consistent set.
                SyncLock lockBufferBraille
                sbufferBraille = stringa
                ibufferBraillePosition = 0
                bCursorBraille = cursor
                iCursorBraillePosition = curPos
                iStartSel = startSel
                iEndSel = endSel
                End SyncLock
                ' Sized one cell too large here, then trimmed to Common.lenRigaBraille by
                ' String2Braille.
                ReDim celle(Common.lenRigaBraille)
                ' A curPos of -1 draws no cursor cell even when cursor is True. bCursorBraille is
                ' still set above, so the page keys send arrow keys for that text.
                If cursor And Not (curPos = -1) Then
                    String2Braille(stringa, lenstringa, celle, lenCelle, True, curPos, startSel, endSel)
                Else
                    String2Braille(stringa, lenstringa, celle, lenCelle, False, 0, startSel, endSel)
                End If
                ' The type strings must match those set by the init and search routines exactly,
                ' or the device receives nothing.
                If Common.tipoRigaBraille = "TouchMe" Then
                    UpdateBrailleDisplay(celle, lenCelle)
                ElseIf Common.tipoRigaBraille = "Braille Edge, Braille Sense" Then
                    SendData(celle)
                ElseIf Common.tipoRigaBraille = "Luce Braille" Then
                    UpdateBrailleDisplay(celle, lenCelle)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends a window to the device like BrailleOutString but leaves the stored buffer, position,
    ''' cursor and selection untouched. The polling threads use it for paging and blink redraws
    ''' while holding lockBufferBraille.
    ''' </summary>
    Public Sub BrailleOutStringNavigation(stringa As String, lenstringa As Integer, Optional cursor As Boolean = False, Optional curPos As Integer = 0, Optional startSel As Integer = -1, Optional endSel As Integer = -1)
        Dim celle() As Byte
        Dim lenCelle As Integer
        Try
            If Common.useBraille Then
                ReDim celle(Common.lenRigaBraille)
                If cursor And Not (curPos = -1) Then
                    String2Braille(stringa, lenstringa, celle, lenCelle, True, curPos, startSel, endSel)
                Else
                    String2Braille(stringa, lenstringa, celle, lenCelle, False, 0, startSel, endSel)
                End If
                If Common.tipoRigaBraille = "TouchMe" Then
                    UpdateBrailleDisplay(celle, lenCelle)
                ElseIf Common.tipoRigaBraille = "Braille Edge, Braille Sense" Then
                    SendData(celle)
                ElseIf Common.tipoRigaBraille = "Luce Braille" Then
                    UpdateBrailleDisplay(celle, lenCelle)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a routing key press to the form as a cursor move, marshalled onto the UI thread
    ''' through Invoke. Only the first control reference that is set is checked for focus, in the
    ''' order rich text box, read-only rich text box, text box, combo box. The key number is read
    ''' from TastoCRPremuto at that time.
    ''' </summary>
    Public Sub SingleClickCR()
        Try
            If Common.CurrentMe IsNot Nothing Then
                If Common.CurrentMe.InvokeRequired Then
                    Common.CurrentMe.Invoke(New MethodInvoker(AddressOf SingleClickCR))
                Else
                    If Common.CurrentControlRTB IsNot Nothing Then
                        If Common.CurrentControlRTB.Focused Then
                            Common.CurrentMe.OnCRMoveCursorRtb(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlRTB_ReadOnly IsNot Nothing Then
                        If Common.CurrentControlRTB_ReadOnly.Focused Then
                            Common.CurrentMe.OnCRMoveCursorRtbReadOnly(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlTB IsNot Nothing Then
                        If Common.CurrentControlTB.Focused Then
                            Common.CurrentMe.OnCRMoveCursorTb(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlCB IsNot Nothing AndAlso Common.CurrentControlCB.Focused Then
                        Common.CurrentMe.OnCRMoveCursorCb(TastoCRPremuto)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a routing double click to the form on the UI thread, using the same control order
    ''' as SingleClickCR.
    ''' </summary>
    Public Sub DoubleClickCR()
        Try
            If Common.CurrentMe IsNot Nothing Then
                If Common.CurrentMe.InvokeRequired Then
                    Common.CurrentMe.Invoke(New MethodInvoker(AddressOf DoubleClickCR))
                Else
                    If Common.CurrentControlRTB IsNot Nothing Then
                        If Common.CurrentControlRTB.Focused Then
                            Common.CurrentMe.OnCRDoubleClickRtb(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlRTB_ReadOnly IsNot Nothing Then
                        If Common.CurrentControlRTB_ReadOnly.Focused Then
                            Common.CurrentMe.OnCRDoubleClickRtbReadOnly(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlTB IsNot Nothing Then
                        ' Here an unfocused text box still lets a focused combo box receive the
                        ' double click. In SingleClickCR an unfocused text box ends the check.
                        If Common.CurrentControlTB.Focused Then
                            Common.CurrentMe.OnCRDoubleClickTb(TastoCRPremuto)
                        ElseIf Common.CurrentControlCB IsNot Nothing AndAlso Common.CurrentControlCB.Focused Then
                            Common.CurrentMe.OnCRDoubleClickCb(TastoCRPremuto)
                        End If
                    ElseIf Common.CurrentControlCB IsNot Nothing AndAlso Common.CurrentControlCB.Focused Then
                        Common.CurrentMe.OnCRDoubleClickCb(TastoCRPremuto)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


End Module
