Imports System.IO
Imports System.Reflection
Imports System.Media
Imports System.Globalization.CultureInfo
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports WMPLib
Imports Microsoft
Imports DMSInkjetLib
Imports Xceed.Document.NET
Imports Xceed.Words.NET
Imports System.Dynamic
Partial Module Common

    ''' <summary>
    ''' Every field of a Module is shared by the whole program for the life of the process. Each
    ''' starts at its type's default (False, 0 or Nothing) until code assigns it.
    ''' </summary>
    Public gbPresentazioneInCorso As Boolean
    ''' <summary>
    ''' Boolean, while the default declared below it is Object. Copying that default into this field
    ''' converts at run time. Nothing gives False, the text "True" or "False" is parsed, a number
    ''' gives True unless it is 0, and any other text throws InvalidCastException.
    ''' </summary>
    Public gModalitaPostaElettronicaSemplificata As Boolean
    ''' <summary>
    ''' No As clause, so this field and the next are Object and start as Nothing. Reading them into
    ''' a typed field is a conversion done at run time.
    ''' </summary>
    Public MODALITAPOSTAELETTRONICASEMPLIFICATA_DEFAULT
    ''' <summary>
    ''' Being Object, it can be joined into a path with &amp;, and the join turns it into text.
    ''' While it is still Nothing the join adds nothing and raises no error. A missing assignment
    ''' therefore shows up only as a wrong path, not as an exception.
    ''' </summary>
    Public NOMEFILE_EMAILS_BIN_FTP
    ''' <summary>
    ''' Nothing until assigned. Calling a String method on it before then throws
    ''' NullReferenceException. The = operator and Len treat Nothing as a zero-length string, so
    ''' those checks cannot show whether the field was ever set.
    ''' </summary>
    Public sComputerName As String

    'DICHIARAZIONI DEI TIPO DI DISPOSITIVO (solo x sviluppo)
    Public MAESTRO_PLUS As Boolean
    ''' <summary>
    ''' MAESTRO_PLUS, this field and the two below are four separate Booleans, all False at start.
    ''' Nothing in this module keeps them mutually exclusive, so any mix of them can be True at
    ''' once.
    ''' </summary>
    Public MAESTRO3 As Boolean
    ''' <summary>
    ''' Separate from PC_PRESENTAZIONE_MUSEO on the next line. Setting one leaves the other as it
    ''' was.
    ''' </summary>
    Public PC_PRESENTAZIONE As Boolean
    ''' <summary>
    ''' False until assigned, like the other device flags. It is a plain variable, so any part of
    ''' the program can change it at run time.
    ''' </summary>
    Public PC_PRESENTAZIONE_MUSEO As Boolean

    'DICHIARAZIONI DEL BRAILLE
    Public comPortButton1 As SerialPort
    ''' <summary>
    ''' Text kept beside the SerialPort declared above. Assigning this field does not touch that
    ''' port object. An already created port keeps its own PortName until code sets it there as
    ''' well.
    ''' </summary>
    Public sPortNumberButton1 As String

    ''' <summary>
    ''' Paired with gsNomeScanner below only by placement. This Boolean can be True while the name
    ''' is still Nothing.
    ''' </summary>
    Public useScanner As Boolean
    ''' <summary>
    ''' Nothing until assigned. DEFAULT_SCANNER_NAME further down is also Nothing until something
    ''' sets it, so copying that default in too early still leaves no name.
    ''' </summary>
    Public gsNomeScanner As String

    ''' <summary>
    ''' A single Boolean, so only two modes can be told apart. It starts False.
    ''' </summary>
    Public bTableMode As Boolean

    ''' <summary>
    ''' The setting in use. Its default on the next line is a variable, not a Const, so it reads
    ''' False until assigned, and copying it in earlier also gives False.
    ''' </summary>
    Public gbStartAutoReadAfterScan As Boolean
    ''' <summary>
    ''' Written in upper case like the Const defaults further down, but declared without Const. It
    ''' can be read and changed at run time like any other field.
    ''' </summary>
    Public DEFAULT_START_AUTO_READ_AFTER_SCAN As Boolean
    ''' <summary>
    ''' Nothing until assigned, so it cannot serve as a fallback name before then.
    ''' </summary>
    Public DEFAULT_SCANNER_NAME As String

    ''' <summary>
    ''' Nothing until assigned. Path.Combine throws ArgumentNullException when any part is Nothing,
    ''' so building a file path under this folder fails until it is set.
    ''' </summary>
    Public tempFolder As String

    'for FineReader
    Public Engine As FREngine.Engine
    ''' <summary>
    ''' From here to SDK_11_LICENSE_FILE_NAME the fields have no As clause, so they are Object and
    ''' start as Nothing.
    ''' </summary>
    Public FRE_DLL_FOLDER
    ''' <summary>
    ''' Whatever is stored here keeps its own run-time type. Reading it into a String or Integer
    ''' field converts at that moment and throws InvalidCastException if the conversion is
    ''' impossible.
    ''' </summary>
    Public COMMON_APP_DATA_FOLDER
    Public FRE_RUNTIME_LICENSE_FOLDER
    Public FRE_RUNTIME_LICENSE_NUMBER
    ''' <summary>
    ''' Object like its neighbours. File.Exists returns False for Nothing instead of throwing, so
    ''' checking for this file before the field is assigned simply reports that there is no file.
    ''' </summary>
    Public OPEN_LICENSE_FILE_NAME
    Public FRE_DEVELOP_LICENSE_NUMBER
    Public SDK_LICENSE_FILE_NAME

    ''' <summary>
    ''' A second pair of a number and a file name, beside FRE_DEVELOP_LICENSE_NUMBER and
    ''' SDK_LICENSE_FILE_NAME. Nothing in this module links either pair to giFRE_License_Type. Which
    ''' pair is used is decided by the code that reads them.
    ''' </summary>
    Public FRE_11_DEVELOP_LICENSE_NUMBER
    ''' <summary>
    ''' Separate from SDK_LICENSE_FILE_NAME. Assigning one of the two file names does not fill the
    ''' other.
    ''' </summary>
    Public SDK_11_LICENSE_FILE_NAME


    ''' <summary>
    ''' A Byte, so the licence type code can only be 0 to 255.
    ''' </summary>
    Public giFRE_License_Type As Byte


    ''' <summary>
    ''' This Boolean does not create or check the recognizer field below. That field stays Nothing
    ''' until an engine is assigned, so test it for Nothing before use even when this is True.
    ''' </summary>
    Public useSpeechRecognition As Boolean
    ''' <summary>
    ''' The field has the same name as its type. Inside this module the plain name means the field,
    ''' so the type is written with its full Microsoft.Speech namespace. That also keeps it apart
    ''' from the System.Speech class of the same name.
    ''' </summary>
    Public SpeechRecognitionEngine As Microsoft.Speech.Recognition.SpeechRecognitionEngine
    ''' <summary>
    ''' Nothing until assigned. In Visual Basic = "" is True for Nothing, so an emptiness check
    ''' cannot tell an unset command from an empty one.
    ''' </summary>
    Public gsComandoRiconoscimentoVocale As String
    ''' <summary>
    ''' Upper-case like a constant but declared as a variable, so it is 0 until assigned and can
    ''' change at run time. No unit is stated in this module.
    ''' </summary>
    Public TEMPO_DI_ATTESA_COMANDO_VOCALE As Integer

    ''' <summary>
    ''' No As clause, so it is Object, starts as Nothing and keeps whatever type is assigned to it.
    ''' </summary>
    Public PWD_ARUBA_WL

    ''' <summary>
    ''' Starts at 0, which is below MINZOOMFACTOR, until something assigns it.
    ''' </summary>
    Public gdZoomFactor As Double
    ''' <summary>
    ''' Zoom runs from 1 to 40 in steps of 1, giving 40 levels. DEFAULTZOOMFACTOR must stay between
    ''' MINZOOMFACTOR and MAXZOOMFACTOR. These Integer limits widen to Double when compared with
    ''' gdZoomFactor.
    ''' </summary>
    Public Const DEFAULTZOOMFACTOR As Integer = 1
    ''' <summary>
    ''' Equal to DEFAULTZOOMFACTOR, so the default zoom is the smallest level. Raising this minimum
    ''' above 1 without raising the default would put the default out of range.
    ''' </summary>
    Public Const MINZOOMFACTOR As Integer = 1
    ''' <summary>
    ''' Comparing gdZoomFactor with this limit widens 40 to 40.0. For example, Math.Min(41.0,
    ''' MAXZOOMFACTOR) picks the Double overload and returns 40.0.
    ''' </summary>
    Public Const MAXZOOMFACTOR As Integer = 40
    ''' <summary>
    ''' Double while the limits are Integer, so gdZoomFactor + ZOOMFACTORSTEP stays Double. From
    ''' MINZOOMFACTOR it takes (40 - 1) / 1 = 39 steps to reach the maximum. A fractional step such
    ''' as 0.5 would give (40 - 1) / 0.5 + 1 = 79 levels, and repeated adding can then collect
    ''' floating-point rounding, so range checks would need a tolerance.
    ''' </summary>
    Public Const ZOOMFACTORSTEP As Double = 1

    ''' <summary>
    ''' Nothing until assigned. File.Exists on it returns False rather than throwing, and
    ''' File.Delete on Nothing throws ArgumentNullException.
    ''' </summary>
    Public tempFileWave As String
    ''' <summary>
    ''' These fields hold references to live controls, not copies. Changes made through them act on
    ''' the control itself.
    ''' </summary>
    Public CurrentControlRTB As RichTextBox
    ''' <summary>
    ''' A second RichTextBox reference, held apart from CurrentControlRTB. Nothing here stops both
    ''' fields from pointing at the same control, and nothing keeps either one in step with the
    ''' other.
    ''' </summary>
    Public CurrentControlRTB_ReadOnly As RichTextBox
    ''' <summary>
    ''' Assigning this does not clear CurrentControlRTB or CurrentControlCB. Several current
    ''' controls of different types can therefore be set at the same time.
    ''' </summary>
    Public CurrentControlTB As TextBox
    ''' <summary>
    ''' Holds the last ComboBox assigned to it. A control disposed since then stays referenced here,
    ''' with IsDisposed returning True, until the field is set to Nothing.
    ''' </summary>
    Public CurrentControlCB As ComboBox
    ''' <summary>
    ''' Nothing until a MediaPlayer is assigned. The Boolean on the next line is a separate field
    ''' and does not change when this object does.
    ''' </summary>
    Public dlgMP As MediaPlayer
    ''' <summary>
    ''' False at start. It is not derived from dlgMP, so it can disagree with that object unless
    ''' both are set together.
    ''' </summary>
    Public MediaPlayerNascosto As Boolean
    ''' <summary>
    ''' Nothing until a WebYouTube is assigned. Like dlgMP, it is paired with a separate Boolean on
    ''' the next line.
    ''' </summary>
    Public dlgYT As WebYouTube
    ''' <summary>
    ''' Changes only when assigned. Nothing here ties it to dlgYT.
    ''' </summary>
    Public YoutubeNascosto As Boolean
    ''' <summary>
    ''' The setting in use. Its default on the next line is a variable, so copying it in before
    ''' startup assigns it gives False.
    ''' </summary>
    Public gbAvvioAutomaticoAlmanacco As Boolean
    ''' <summary>
    ''' Despite the upper-case name this is a variable, False until assigned.
    ''' </summary>
    Public AVVIOAUTOMATICOALMANACCO_DEFAULT As Boolean

    ''' <summary>
    ''' A variable default, False until assigned. bFullScreen on the next line holds the value in
    ''' use.
    ''' </summary>
    Public FULL_SCREEN_DEFAULT As Boolean
    ''' <summary>
    ''' False at start, so full screen stays off until something assigns True.
    ''' </summary>
    Public bFullScreen As Boolean
    ''' <summary>
    ''' A variable default, False until assigned.
    ''' </summary>
    Public BLOCK_WINDOWS_DEFAULT As Boolean
    ''' <summary>
    ''' Listed after BLOCK_WINDOWS_DEFAULT but with a different name. Only their placement links the
    ''' two.
    ''' </summary>
    Public bLockWindowsTopMost As Boolean


    ''' <summary>
    ''' An Integer variable, 0 until assigned. An array declared as Dim a(NUMERO_SEGNALIBRI - 1)
    ''' gets upper bound -1 and no items while this is 0. With 10 it gets indexes 0 to 9.
    ''' </summary>
    Public NUMERO_SEGNALIBRI As Integer

    'VOCE
    Public USE_SPEECH_DEFAULT As Boolean
    ''' <summary>
    ''' Nothing until assigned. nomeSintesi further down is the String that holds the value in use.
    ''' </summary>
    Public TIPO_SINTESI_DEFAULT As String
    ''' <summary>
    ''' This and ECHO_PAROLA_DEFAULT below are two separate Booleans, so both can be True together.
    ''' Neither is a Const.
    ''' </summary>
    Public ECHO_CARATTERE_DEFAULT As Boolean
    Public ECHO_PAROLA_DEFAULT As Boolean
    ''' <summary>
    ''' An Integer with no range enforced in this module. It is 0 until assigned.
    ''' </summary>
    Public VOLUME_SINTESI_DEFAULT As Integer
    ''' <summary>
    ''' Like the volume default, an unbounded Integer that is 0 until assigned.
    ''' </summary>
    Public VELOCITA_SINTESI_DEFAULT As Integer

    'Tipo di lettore di schermo per cui la tavoletta risulta compatibile (NOME_HIMS sta sia per Edge che per Sense)
    Public Const NOME_TOUCHME As String = "TouchMe"
    ''' <summary>
    ''' The value is both model names joined by a comma and a space. It therefore equals neither
    ''' NOME_HIMS_BRAILLE_EDGE nor NOME_HIMS_BRAILLE_SENSE, and a renamed model must be changed here
    ''' as well.
    ''' </summary>
    Public Const NOME_HIMS As String = "Braille Edge, Braille Sense"
    ''' <summary>
    ''' Differs from each model name declared below, so comparing any of them with this one using =
    ''' gives False.
    ''' </summary>
    Public Const NOME_LUCE As String = "Luce Braille"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'DEFINIZIONE DEI TIPI DI TAVOLETTA BRAILLE DISPONIBILI CON IL SISTEMA 
    Public Const NOME_TOUCHME_40 As String = "TouchMe 40"
    ''' <summary>
    ''' Both TouchMe model names begin with NOME_TOUCHME. "TouchMe 80".StartsWith(NOME_TOUCHME) is
    ''' True, while "TouchMe 80" = NOME_TOUCHME is False. Only the prefix test matches a model to
    ''' that name.
    ''' </summary>
    Public Const NOME_TOUCHME_80 As String = "TouchMe 80"
    ''' <summary>
    ''' NOME_HIMS contains this name, so NOME_HIMS.Contains(NOME_HIMS_BRAILLE_SENSE) is True even
    ''' though the two strings are not equal. Contains is ordinal and case-sensitive.
    ''' </summary>
    Public Const NOME_HIMS_BRAILLE_SENSE As String = "Braille Sense"
    ''' <summary>
    ''' Likewise NOME_HIMS.Contains(NOME_HIMS_BRAILLE_EDGE) is True. A shorter text such as
    ''' "Braille" would match both models in NOME_HIMS, so a Contains test needs the full model
    ''' name.
    ''' </summary>
    Public Const NOME_HIMS_BRAILLE_EDGE As String = "Braille Edge"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public USE_BRAILLE_DEFAULT As Boolean
    ''' <summary>
    ''' Nothing until assigned. tipoRigaBraille further down holds the value in use.
    ''' </summary>
    Public TIPORIGABRAILLE_DEFAULT As String
    ''' <summary>
    ''' 0 until assigned. Integer division by it with \ throws DivideByZeroException, so it must be
    ''' set before any cell count is derived from it.
    ''' </summary>
    Public LENRIGA_DEFAULT As Integer
    ''' <summary>
    ''' 0 until assigned. Both PORT_TYPE_DEFAULT_USB and PORT_TYPE_DEFAULT_COM hold that same value
    ''' before they are set, so this default matches either one then.
    ''' </summary>
    Public PORT_TYPE_DEFAULT As Integer
    ''' <summary>
    ''' The USB and COM codes are variables, not constants. Both are 0 and therefore equal until
    ''' startup assigns them, so comparing portType against them before then cannot tell the two
    ''' apart.
    ''' </summary>
    Public PORT_TYPE_DEFAULT_USB As Integer
    ''' <summary>
    ''' Nothing here checks that this code and PORT_TYPE_DEFAULT_USB end up different. If they are
    ''' given the same number, the two kinds stay indistinguishable.
    ''' </summary>
    Public PORT_TYPE_DEFAULT_COM As Integer
    ''' <summary>
    ''' A numeric port, 0 until assigned. It is kept apart from the String sPortNumberButton1, so
    ''' the two hold ports in different forms.
    ''' </summary>
    Public COMMPORT_DEFAULT As Integer
    ''' <summary>
    ''' A variable default, False until assigned. cursorBrailleBlinking further down is the value in
    ''' use.
    ''' </summary>
    Public CURSORBRAILLEBLINKING_DEFAULT As Boolean
    ''' <summary>
    ''' The same holds for these two braille type codes: both are 0 until assigned.
    ''' </summary>
    Public BRAILLE_TYPE_DEFAULT_HIMS_LUCE As Integer
    ''' <summary>
    ''' In a Select Case on brailleType with a Case for each code, the first matching Case wins
    ''' while both codes are still 0. The order of the Cases then decides the result.
    ''' </summary>
    Public BRAILLE_TYPE_DEFAULT_TOUCHME As Integer
    ''' <summary>
    ''' No As clause, so Object. Assigning it to the Boolean DisableSearchBrailleAtStartup converts
    ''' at run time, and Nothing gives False.
    ''' </summary>
    Public DISABLE_BRAILLE_SEARCH_AT_STARTUP_DEFAULT
    ''' <summary>
    ''' Object, while GB_WRITE_8DOTS_MUSIC_BRAILLE_DEFAULT further down is a Boolean Const with a
    ''' similar name. The two are separate and can hold different values.
    ''' </summary>
    Public WRITE_MUSIC_BRAILLE_DEFAULT
    ''' <summary>
    ''' Object. Copying it into the Boolean blockWindowsKeys converts at run time: Nothing gives
    ''' False, and text that is neither "True", "False" nor a number throws InvalidCastException.
    ''' </summary>
    Public BLOCKWINDOWSKEYS_DEFAULT


    'DICHIARAZIONI DELLA VOCE
    Public useSpeech As Boolean
    ''' <summary>
    ''' Nothing until assigned. Calling String members on it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Public nomeSintesi As String
    ''' <summary>
    ''' An Integer 0 until assigned. Nothing in this module clamps it to a range.
    ''' </summary>
    Public volumeSintesi As Integer
    ''' <summary>
    ''' Unbounded like volumeSintesi and 0 until assigned.
    ''' </summary>
    Public velocitaSintesi As Integer
    ''' <summary>
    ''' Separate from echoParola on the next line, so both can be True at once.
    ''' </summary>
    Public echoCarattere As Boolean
    Public echoParola As Boolean
    ''' <summary>
    ''' Upper-case but a variable, so it is False until assigned and can change at run time.
    ''' </summary>
    Public USEDOTNETSPEECH As Boolean
    ''' <summary>
    ''' A variable, False until assigned.
    ''' </summary>
    Public SHOW_ALL_LNG_SPEECH_VOICES As Boolean

    ''' <summary>
    ''' Set separately from useSpeech, so both can be True together. Checking useSpeech alone does
    ''' not show whether an error was recorded.
    ''' </summary>
    Public speechError As Boolean

    'DICHIARAZIONI DEL BRAILLE
    Public useBraille As Boolean
    ''' <summary>
    ''' Nothing until assigned. Comparing it with = to the model names above is exact, not a prefix
    ''' or substring test.
    ''' </summary>
    Public tipoRigaBraille As String
    ''' <summary>
    ''' An Integer, 0 until assigned. With 40 cells, a 100-character text split into line-sized
    ''' pieces needs (100 + 40 - 1) \ 40 = 3 pieces, the last holding 20 characters.
    ''' </summary>
    Public lenRigaBraille As Integer
    ''' <summary>
    ''' An Integer, unlike the String port name kept for the button port above. Turning it into a
    ''' serial port name takes text such as "COM" &amp; commPort, so 3 gives "COM3".
    ''' </summary>
    Public commPort As Integer
    ''' <summary>
    ''' In a Select Case comparing this with PORT_TYPE_DEFAULT_USB and PORT_TYPE_DEFAULT_COM, the
    ''' first Case wins while both codes still hold 0.
    ''' </summary>
    Public portType As Integer
    ''' <summary>
    ''' False at start. The default CURSORBRAILLEBLINKING_DEFAULT is separate and has to be copied
    ''' in.
    ''' </summary>
    Public cursorBrailleBlinking As Boolean

    ''' <summary>
    ''' Separate from useBraille, so both can be True. Reading useBraille alone does not show an
    ''' error.
    ''' </summary>
    Public brailleError As Boolean
    ''' <summary>
    ''' Nothing until assigned. = is exact here, so "TouchMe 40" does not equal NOME_TOUCHME.
    ''' </summary>
    Public nomeRigaBraille As String
    ''' <summary>
    ''' A plain Integer, not an Enum, so any Integer is accepted. The named codes it is meant to
    ''' match, BRAILLE_TYPE_DEFAULT_HIMS_LUCE and BRAILLE_TYPE_DEFAULT_TOUCHME, are variables as
    ''' well.
    ''' </summary>
    Public brailleType As Integer

    ''' <summary>
    ''' Boolean, while its default DISABLE_BRAILLE_SEARCH_AT_STARTUP_DEFAULT is Object, so copying
    ''' the default in converts at run time.
    ''' </summary>
    Public DisableSearchBrailleAtStartup As Boolean


    ''' <summary>
    ''' The value in use, False at start, which matches the Const default declared below.
    ''' </summary>
    Public gbwrite8DotsMusicBraille As Boolean
    ''' <summary>
    ''' A Const, unlike most defaults in this module, so it is fixed at build time and cannot be
    ''' changed at startup.
    ''' </summary>
    Public Const GB_WRITE_8DOTS_MUSIC_BRAILLE_DEFAULT As Boolean = False
    ''' <summary>
    ''' Typed Agenda and starts at that type's default value until assigned.
    ''' </summary>
    Public AgendaAppuntamenti As Agenda

    ''' <summary>
    ''' Boolean and False at start. BLOCKWINDOWSKEYS_DEFAULT is Object and converts when copied in.
    ''' </summary>
    Public blockWindowsKeys As Boolean

    Public AccountInUso As EMAIL_ACCOUNT
    ''' <summary>
    ''' Two Integers on one line, each with its own As clause. Both start at 0.
    ''' </summary>
    Public mpx As Integer, mpy As Integer
    ''' <summary>
    ''' Nothing until assigned, like the two String fields after it. Joining them with &amp; treats
    ''' Nothing as no text, so a full name built too early comes out short without an error.
    ''' </summary>
    Public gsNomeUtente As String
    Public gsCognomeUtente As String
    Public gsEmail As String

    Public gstructDatiPersona As DATI_PERSONA_RICHIEDENTE_SERVIZIO
    ''' <summary>
    ''' Nothing until assigned. File.Exists returns False for it before then.
    ''' </summary>
    Public NOMEFILE_COLORS_SETTINGS As String
    ''' <summary>
    ''' An array declared with empty parentheses has no size and is Nothing until assigned. Reading
    ''' Length or an item before then throws NullReferenceException. This holds for every array in
    ''' this module.
    ''' </summary>
    Public ElencoModalitaColore() As String
    ''' <summary>
    ''' An Integer, 0 at start. Nothing here ties it to the length of ElencoModalitaColore, so using
    ''' it as an index there needs its own range check.
    ''' </summary>
    Public giCurrentColorCombination As Integer
    ''' <summary>
    ''' Until assigned, each colour holds Color.Empty. Its ToArgb is 0, which is fully transparent,
    ''' not Color.Black.
    ''' </summary>
    Public giColoreTesto As System.Drawing.Color
    ''' <summary>
    ''' Like giColoreTesto, Color.Empty at start. Color equality compares more than ARGB, so
    ''' Color.Empty does not equal Color.FromArgb(0, 0, 0, 0). Test IsEmpty to see whether a colour
    ''' was set.
    ''' </summary>
    Public giColoreSfondo As System.Drawing.Color
    ''' <summary>
    ''' The third colour, also Color.Empty until assigned.
    ''' </summary>
    Public giColoreEdit As System.Drawing.Color
    ''' <summary>
    ''' These three defaults are Object, not Color or Integer. Whatever they hold is converted only
    ''' when it is assigned to a typed field.
    ''' </summary>
    Public COMBINAZIONE_DEFAULT
    ''' <summary>
    ''' Assigning it to a Color field works at run time only if it holds a boxed Color. An Integer
    ''' ARGB value would have to go through Color.FromArgb first.
    ''' </summary>
    Public COLORE_TESTO_DEFAULT
    ''' <summary>
    ''' Object like COLORE_TESTO_DEFAULT, and converted the same way when copied into a typed field.
    ''' </summary>
    Public COLORE_SFONDO_DEFAULT


    ''' <summary>
    ''' Nothing until assigned, so file calls given this path fail or report no file until it is
    ''' set.
    ''' </summary>
    Public NOMEFILE_CHAR_SETTINGS As String
    ''' <summary>
    ''' Starts at 0. A System.Drawing.Font cannot be created with size 0, so this must be set before
    ''' a font is built from it.
    ''' </summary>
    Public giCharSize As Single
    ''' <summary>
    ''' An Integer, 0 until assigned. Integer division by it with \ throws DivideByZeroException,
    ''' while / widens to Double and gives Infinity.
    ''' </summary>
    Public giAvailableWndWidth As Integer
    ''' <summary>
    ''' Object. giCharSize is Single, so assigning this value to it converts at run time.
    ''' </summary>
    Public DEFAULT_CHAR_SIZE
    ''' <summary>
    ''' Sizes are kept as text. Converting them to the Single giCharSize follows the current
    ''' culture's decimal separator, so the same text can give different sizes under different
    ''' cultures.
    ''' </summary>
    Public ElencoDimensioniCarattere() As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_NVDA_SETTINGS As String
    ''' <summary>
    ''' Typed Single, not Boolean. In a condition any nonzero value such as 0.5 or -1 counts as
    ''' True, and only 0 counts as False.
    ''' </summary>
    Public disableNVDA As Single
    ''' <summary>
    ''' Nothing until assigned, so For Each over it throws NullReferenceException.
    ''' </summary>
    Public animali() As String

    ''' <summary>
    ''' Nothing until assigned. UBound on Nothing throws ArgumentNullException.
    ''' </summary>
    Public FasceOrarie() As String
    ''' <summary>
    ''' Separate from TipoRicercaRubrica on the next line. Each array must be filled on its own.
    ''' </summary>
    Public TipoRicerchePagineBianche() As String
    ''' <summary>
    ''' Nothing until assigned. Length on it throws until then.
    ''' </summary>
    Public TipoRicercaRubrica() As String

    ''' <summary>
    ''' An Integer, 0 until assigned. Copying the Object DEFAULT_LISTEN_TIME into it converts at run
    ''' time and throws InvalidCastException for text that is not a number.
    ''' </summary>
    Public gi_ListenTime As Integer
    ''' <summary>
    ''' No As clause, so Object and Nothing at start. Converting Nothing to Integer gives 0.
    ''' </summary>
    Public DEFAULT_LISTEN_TIME

    'STAMPA IN NERO
    Public giFontSizeStampaInNero As Integer
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsNomeStampanteInNero As String

    'STAMPA IN BRAILLE
    Public TipiStampantiBrailleGestite() As String
    ''' <summary>
    ''' An Integer, 0 at start.
    ''' </summary>
    Public giNumeroPagine As Integer
    ''' <summary>
    ''' This String and the one on the next line are separate. Setting one does not fill the other.
    ''' </summary>
    Public gsTipoStampanteBraille As String
    Public gsNomeStampanteBraille As String

    ''' <summary>
    ''' Characters per line and lines per page set how much text one braille page holds. For
    ''' example, 40 by 25 gives 1000 cells.
    ''' </summary>
    Public ginCarPerRigaStampaBraille As Integer
    ''' <summary>
    ''' Page count for a text of n lines is (n + lines per page - 1) \ lines per page. With 25 lines
    ''' per page, 60 lines need (60 + 24) \ 25 = 3 pages. While this field is 0 that division throws
    ''' DivideByZeroException.
    ''' </summary>
    Public ginRighePerPaginaStampaBraille As Integer
    ''' <summary>
    ''' Sheet sizes are in inches as Single, so fractional sizes such as 8.5 by 11 are kept.
    ''' </summary>
    Public giLarghezzaFoglioStampaBrailleInPollici As Single
    ''' <summary>
    ''' System.Drawing.Printing measures paper in hundredths of an inch. A length of 11 becomes 1100
    ''' there, and a width of 8.5 becomes 850.
    ''' </summary>
    Public giLunghezzaFoglioStampaBrailleInPollici As Single
    ''' <summary>
    ''' A separate Integer from giNumeroPagine above. Neither is computed from the other in this
    ''' module.
    ''' </summary>
    Public ginPagineTotaliStampaBraille As Integer
    ''' <summary>
    ''' False at start.
    ''' </summary>
    Public gbPageNumber As Boolean

    'Inklusion
    Public BraillePattern() As String
    ''' <summary>
    ''' Separate from BraillePattern above. Nothing here keeps their lengths equal, so pairing item
    ''' i of one with item i of the other needs both filled to the same length.
    ''' </summary>
    Public InkPattern() As String
    ''' <summary>
    ''' No As clause, so Object and Nothing at start. Used in a condition, Nothing converts to
    ''' False.
    ''' </summary>
    Public bGeminiSuperInkDoubleSize
    ''' <summary>
    ''' The two braille tables are the two values of one Boolean: True selects NABCC6 and False
    ''' selects EBCC. A third table would need a different type.
    ''' </summary>
    Public Const TABLE_NABCC6 As Boolean = True
    ''' <summary>
    ''' Since EBCC is the False value, any Boolean that has not been assigned already selects EBCC.
    ''' </summary>
    Public Const TABLE_EBCC As Boolean = False
    ''' <summary>
    ''' False at start, which matches its Const default on the next line.
    ''' </summary>
    Public bMenuRidottiPerLaScuola As Boolean
    ''' <summary>
    ''' A Const default, fixed at build time.
    ''' </summary>
    Public Const MENU_RIDOTTI_PER_LA_SCUOLA_DEFAULT As Boolean = False
    ''' <summary>
    ''' Nothing until created. Items come back as Object.
    ''' </summary>
    Public VocabolarioTreccani As System.Collections.ArrayList

    ''' <summary>
    ''' Starts False while GBAUTOREADMODE_DEFAULT is True. The default takes effect only once it is
    ''' copied into this field.
    ''' </summary>
    Public gbAutoReadMode As Boolean
    ''' <summary>
    ''' A Const default, fixed at build time.
    ''' </summary>
    Public Const GBAUTOREADMODE_DEFAULT As Boolean = True

    ''' <summary>
    ''' Separate from gbAutoReadMode, False at start, and equal to its Const default.
    ''' </summary>
    Public gbAutoReadModeKaraoke As Boolean
    ''' <summary>
    ''' A Const default, fixed at build time. Karaoke mode is a separate Boolean from
    ''' gbAutoReadMode, so both can be True together.
    ''' </summary>
    Public Const GBAUTOREADMODEKARAOKE_DEFAULT As Boolean = False

    ''' <summary>
    ''' False at start, which matches its Const default.
    ''' </summary>
    Public gbAutoStartWinlucyAtWindowsStartup As Boolean
    ''' <summary>
    ''' A Const default, fixed at build time.
    ''' </summary>
    Public Const GBAUTOSTARTWINLUCYATWINDOWSSTARTUP_DEFAULT As Boolean = False


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_LANGUAGE_SETTINGS As String
    ''' <summary>
    ''' Nothing until assigned. Copying LANGUAGE_NAME_DEFAULT in converts from Object at run time.
    ''' </summary>
    Public gsLanguageName As String
    ''' <summary>
    ''' An Integer, 0 until assigned.
    ''' </summary>
    Public giLanguageID As Integer
    ''' <summary>
    ''' If this text is passed to CultureInfo, an unknown name throws CultureNotFoundException and
    ''' Nothing throws ArgumentNullException. The Imports of CultureInfo lets its shared members,
    ''' such as CurrentCulture, be named without qualification in this file.
    ''' </summary>
    Public gsLanguageCulture As String
    ''' <summary>
    ''' There is no As clause, so all three names are Object. Assigning LANGUAGE_ID_DEFAULT to the
    ''' Integer giLanguageID converts at run time and throws InvalidCastException if it holds text
    ''' that is not a number.
    ''' </summary>
    Public LANGUAGE_NAME_DEFAULT, LANGUAGE_ID_DEFAULT, LANGUAGE_CULTURE_DEFAULT
    ''' <summary>
    ''' Nothing until assigned. Its order is not tied here to the language triples below.
    ''' </summary>
    Public Lingue() As String
    ''' <summary>
    ''' Each language has a name, ID and culture triple, all typed Object, and one matching
    ''' gsLanguages array below. Adding a language needs both.
    ''' </summary>
    Public IT_LANGUAGE_NAME, IT_LANGUAGE_ID, IT_LANGUAGE_CULTURE
    ''' <summary>
    ''' Three Object names on one line, Nothing until assigned. Assigning the ID to an Integer field
    ''' converts at run time.
    ''' </summary>
    Public EN_LANGUAGE_NAME, EN_LANGUAGE_ID, EN_LANGUAGE_CULTURE
    ''' <summary>
    ''' Object, like every language triple here.
    ''' </summary>
    Public HR_LANGUAGE_NAME, HR_LANGUAGE_ID, HR_LANGUAGE_CULTURE
    ''' <summary>
    ''' Object and Nothing at start.
    ''' </summary>
    Public ES_LANGUAGE_NAME, ES_LANGUAGE_ID, ES_LANGUAGE_CULTURE
    ''' <summary>
    ''' Object and Nothing at start.
    ''' </summary>
    Public FR_LANGUAGE_NAME, FR_LANGUAGE_ID, FR_LANGUAGE_CULTURE
    ''' <summary>
    ''' Object and Nothing at start. The prefix letters are used as written.
    ''' </summary>
    Public AL_LANGUAGE_NAME, AL_LANGUAGE_ID, AL_LANGUAGE_CULTURE
    ''' <summary>
    ''' The last triple. Its table gsLanguagesDE is also the last in the list below.
    ''' </summary>
    Public DE_LANGUAGE_NAME, DE_LANGUAGE_ID, DE_LANGUAGE_CULTURE
    ''' <summary>
    ''' One text table per language, in the same order as the triples above: IT, EN, HR, ES, FR, AL,
    ''' DE.
    ''' </summary>
    Public gsLanguagesIT() As String
    ''' <summary>
    ''' Nothing until assigned, like each language table.
    ''' </summary>
    Public gsLanguagesEN() As String
    Public gsLanguagesHR() As String
    Public gsLanguagesES() As String
    Public gsLanguagesFR() As String
    Public gsLanguagesAL() As String
    ''' <summary>
    ''' Last of the seven tables, matching the DE triple.
    ''' </summary>
    Public gsLanguagesDE() As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public RigheBrailleCompatibili() As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public Operatori() As String
    Public FormatiFileSalvataggioEditor() As String
    Public ElencoObveZaFileTarGz() As String
    ''' <summary>
    ''' Separate from ElencoObveZaFileTarGz above. The two lists are not kept in step here.
    ''' </summary>
    Public ElencoObveZaFile() As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public TXT_TMP_FILE As String

    ''' <summary>
    ''' Seconds, not milliseconds. An API that takes milliseconds needs 59 * 1000 = 59000.
    ''' </summary>
    Public Const TIMEOUT_WEBLOAD As Integer = 59 ' In secondi
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '                      GESTIONE DELLE LINGUE
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    'MESSAGGI DI MENU
    Public gsMenu_Editor As String
    ''' <summary>
    ''' Like gsMenu_Editor above it, Nothing until assigned. Joining it with &amp; gives only the
    ''' other operand, so a label built too early loses this text without an error.
    ''' </summary>
    Public gsMenu_Rubrica As String
    Public gsMenu_Agenda As String
    Public gsMenu_MediaPlayer As String
    Public gsMenu_PostaElettronica As String
    Public gsMenu_Internet As String
    Public gsMenu_Giochi As String
    Public gsMenu_Obveza As String
    Public gsMenu_Biblioteca As String 'Accesso biblioteca (Audiolibri)
    Public gsMenu_FunzioniDiServizio As String
    Public gsMenu_Impostazioni As String
    Public gsMenu_Manuale As String
    ''' <summary>
    ''' Module members can be used without the module name anywhere in the project. A local variable
    ''' with the same name inside a method hides this field there.
    ''' </summary>
    Public gsMenu_EsciDaWinLucy As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_TornaAllEditor As String
    Public gsMenu_EsciDallEditor As String

    ''' <summary>
    ''' Every menu String from here down is Nothing until a language is loaded into it.
    ''' String.Format given one of them as an argument prints nothing for that placeholder instead
    ''' of throwing.
    ''' </summary>
    Public gsMenu_Documento As String
    Public gsMenu_Modifica As String
    Public gsMenu_Vai As String
    Public gsMenu_Leggi As String
    Public gsMenu_Segnalibri As String
    Public gsMenu_InserisciSimbolo As String
    Public gsMenu_NuovoDocumento As String
    Public gsMenu_ApriDocumento As String
    Public gsMenu_SalvaDocumento As String
    Public gsMenu_SalvaDocumentoConNome As String
    Public gsMenu_ChiudiDocumento As String
    Public gsMenu_EliminaDocumento As String
    Public gsMenu_Indietro As String
    Public gsMenu_InizioSelezione As String
    Public gsMenu_FineSelezione As String
    Public gsMenu_SelezionaTutto As String
    Public gsMenu_Copia As String
    Public gsMenu_Taglia As String
    Public gsMenu_Incolla As String
    Public gsMenu_InserisciData As String
    Public gsMenu_InserisciOra As String
    Public gsMenu_Trova As String
    Public gsMenu_TrovaSuccessivo As String
    Public gsMenu_Sostituisci As String

    ''' <summary>
    ''' Each of these menu texts is a separate field, so a new entry needs its own declaration and
    ''' its own assignment.
    ''' </summary>
    Public gsMenu_FrasePrec As String
    Public gsMenu_FraseSucc As String
    Public gsMenu_ParagrafoPrec As String
    Public gsMenu_ParagrafoSucc As String
    Public gsMenu_PaginaPrec As String
    Public gsMenu_PaginaSucc As String
    Public gsMenu_LeggiTestoSel As String
    Public gsMenu_LeggiDaInizioAlCursore As String
    Public gsMenu_LeggiDaCursoreAllaFine As String
    Public gsMenu_LeggiFraseCorrente As String
    Public gsMenu_ImpostaSegnalibro As String
    Public gsMenu_VaAlSegnalibro As String
    Public gsMenu_VaAlSegnalibroPrec As String
    Public gsMenu_VaAlSegnalibroSucc As String
    Public gsMenu_EliminaSegnalibro As String

    ''' <summary>
    ''' Four separate String fields, each Nothing until assigned.
    ''' </summary>
    Public gsMenu_NuovoNominativo As String
    Public gsMenu_ConsultaRubrica As String
    Public gsMenu_ModificaNominativo As String
    Public gsMenu_EliminaNominativo As String

    ''' <summary>
    ''' Five separate String fields, each Nothing until assigned.
    ''' </summary>
    Public gsMenu_AppuntamentiOggi As String
    Public gsMenu_Calendario As String
    Public gsMenu_NuovoAppuntam As String
    Public gsMenu_ConsultaAppuntam As String
    Public gsMenu_EliminaAppuntam As String

    ''' <summary>
    ''' Separate fields, not an array, so an item cannot be picked by number without a Select Case
    ''' or an array built from them.
    ''' </summary>
    Public gsMenu_EmailNuovoMess As String
    Public gsMenu_EmailRecevute As String
    Public gsMenu_EmailInviate As String
    Public gsMenu_EmailInUscita As String
    Public gsMenu_EmailBozze As String
    Public gsMenu_EmailEliminate As String
    Public gsMenu_EmailConfigurazione As String
    Public gsMenu_EmailMsgTornaAlMess As String
    Public gsMenu_EmailMsgSalvaAllegati As String
    Public gsMenu_EmailMsgAggiungiAiContatti As String
    Public gsMenu_EmailMsgRispondiAlMittente As String
    Public gsMenu_EmailMsgInoltraMess As String
    Public gsMenu_EmailMsgEliminaMess As String
    Public gsMenu_EmailMsgChiudiMess As String
    Public gsMenu_EmailMsgModificaMess As String
    Public gsMenu_EmailMsgInviaMess As String
    Public gsMenu_EmailMsgEliminaDelTuttoMess As String
    Public gsMenu_EmailMsgContinuaEditareMess As String
    Public gsMenu_EmailMsgSalvaInBozzeMess As String
    Public gsMenu_EmailMsgEsciSenzaSalvareMess As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_ImpostazioniSintesi As String
    Public gsMenu_ImpostazioniBraille As String
    Public gsMenu_ImpostazioniAvvioAuto As String
    Public gsMenu_ImpostazioniCartelle As String
    Public gsMenu_ImpostazioniColori As String
    Public gsMenu_ImpostazioniLingua As String
    Public gsMenu_ImpostazioniMediaPlayer As String

    ''' <summary>
    ''' Separate from gsMenu_MPSkipFW and the other fields declared later on a single line. All of
    ''' them are String.
    ''' </summary>
    Public gsMenu_MPBranoPrec As String
    Public gsMenu_MPPlay As String
    Public gsMenu_MPPausa As String
    Public gsMenu_MPStop As String
    Public gsMenu_MPBranoSucc As String
    Public gsMenu_MPAlzaVol As String
    Public gsMenu_MPAbbassaVol As String
    Public gsMenu_RiproduciInSottof As String

    Public gsMenu_Esci As String

    ''' <summary>
    ''' No As clause, so this menu text is Object while the ones around it are String.
    ''' </summary>
    Public gsMenu_Borsa
    ''' <summary>
    ''' A String, while gsMenu_Borsa just above is Object. Copying between them converts at run
    ''' time.
    ''' </summary>
    Public gsMenu_Wikipedia As String
    Public gsMenu_Televideo As String
    Public gsMenu_OrarioTreni As String
    Public gsMenu_TornaAllaPagina As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_NuovaRicerca As String
    Public gsMenu_NuovaPagina As String '(alla ricerca precedente)
    Public gsMenu_Intestazioni As String
    Public gsMenu_Intestazioni1 As String
    Public gsMenu_Intestazioni2 As String
    Public gsMenu_Link As String
    Public gsMenu_CampiDiInput As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_GamesTessereBraille As String

    ''' <summary>
    ''' Four separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMenu_Calcolatrice As String
    Public gsMenu_DataEOra As String
    Public gsMenu_Cronometro As String
    Public gsMenu_ContoAllaRovescia As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_AggiornaWinLucy As String
    Public gsMenu_VersioneWinLucy As String
    Public gsMenu_ManualeLicenza As String
    Public gsMenu_ManualeRequisiti As String
    Public gsMenu_ManualeIntro As String
    Public gsMenu_ManualeContatti As String
    Public gsMenu_ManualeCronologiaAgg As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_Visualizza_TornaAlTesto As String


    ''' <summary>
    ''' Three separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMenu_EsciSenzaSpegnere As String
    Public gsMenu_EsciESpegni As String
    Public gsMenu_EsciERiavvia As String

    ''' <summary>
    ''' Four separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMenu_ObveZaSalute As String
    Public gsMenu_ObveZaRicette As String
    Public gsMenu_ObveZaGlossario As String
    Public gsMenu_ObveZaEconomiaDom As String

    ''' <summary>
    ''' Four separate Strings. Operatori further up is an array and is not filled from these by
    ''' anything in this module.
    ''' </summary>
    Public gsMsg_OperatorePer As String
    Public gsMsg_OperatoreDiviso As String
    Public gsMsg_OperatoreMeno As String
    Public gsMsg_OperatorePiu As String

    ''' <summary>
    ''' Ten Strings declared in pairs. ElencoModalitaColore is a separate array and is not filled
    ''' from them here.
    ''' </summary>
    Public gsMsg_ColorBiancosuNero As String
    Public gsMsg_ColorNerosuBianco As String
    Public gsMsg_ColorGiallosuNero As String
    Public gsMsg_ColorNerosuGiallo As String
    Public gsMsg_ColorVerdesuNero As String
    Public gsMsg_ColorNerosuVerde As String
    Public gsMsg_ColorBlusuNero As String
    Public gsMsg_ColorNerosuBlu As String
    Public gsMsg_ColorRossosuNero As String
    Public gsMsg_ColorNerosuRosso As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NonCiSonoApp As String
    Public gsMsg_SelAnno As String
    Public gsMsg_SelMese As String
    Public gsMsg_SelGiorno As String
    Public gsMsg_Appuntamenti As String
    Public gsMsg_NessunAppPerIl As String
    Public gsMsg_PuntoSpazioPremiInvio As String
    Public gsMsg_AppuntamEliminato As String
    Public gsMsg_NessunAppInAgenda As String
    Public gsMsg_Appuntamento As String
    Public gsMsg_StringaVuotaNonValida As String
    Public gsMsg_NuovoAppuntamSalvato As String
    Public gsMsg_NessunAppuntamPerOggi As String
    Public gsMsg_FineTempo As String

    ''' <summary>
    ''' Fifteen separate Strings. The animali array above is not filled from them by anything in
    ''' this module.
    ''' </summary>
    Public gs_AnimaliCane As String
    Public gs_AnimaliGatto As String
    Public gs_AnimaliCavallo As String
    Public gs_AnimaliGrillo As String
    Public gs_AnimaliMaiale As String
    Public gs_AnimaliMucca As String
    Public gs_AnimaliGallo As String
    Public gs_AnimaliCorvo As String
    Public gs_AnimaliGabbiano As String
    Public gs_AnimaliGufo As String
    Public gs_AnimaliLupo As String
    Public gs_AnimaliTigre As String
    Public gs_AnimaliScimpanze As String
    Public gs_AnimaliAquila As String
    Public gs_AnimaliDino As String
    ''' <summary>
    ''' Six separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_UnOra As String
    Public gsMsg_Ore As String
    Public gsMsg_UnMinuto As String
    Public gsMsg_Minuti As String
    Public gsMsg_UnSecondo As String
    Public gsMsg_Secondi As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_SpazioPremiInvio As String
    Public gsMsg_EditorNuovoDocumento As String
    Public gsMsg_SelezionaSpazio As String
    Public gsMsg_EditorTrattinoSpazio As String
    Public gsMsg_SpazioSelezionato As String
    Public gsMsg_NienteSelezionato As String
    Public gsMsg_TestoDaSostituire As String
    Public gsMsg_NuovoTesto As String
    Public gsMsg_TestoSpazio As String
    Public gsMsg_SostituitoCon As String
    Public gsMsg_Volte As String
    Public gsMsg_NonTrovato As String
    ''' <summary>
    ''' The = operator treats Nothing as an empty string, but calling Equals on a field still
    ''' holding Nothing throws NullReferenceException.
    ''' </summary>
    Public gsMsg_Stringa As String
    Public gsMsg_NonTrovataRicDaInizio As String
    Public gsMsg_Si As String
    Public gsMsg_No As String
    Public gsMsg_SpazioNonTrovataPremiInvio As String
    Public gsMsg_InizioDocumento As String
    Public gsMsg_InizioRiga As String
    Public gsMsg_FineDocumento As String
    Public gsMsg_FineRiga As String
    Public gsMsg_RigaVuota As String
    Public gsMsg_SegnalibroImpostato As String
    Public gsMsg_SegnalibroN As String
    Public gsMsg_SegnalibroPos As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NoSegnalibri As String
    Public gsMsg_EliminatoInvio As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_CorpoDelMessaggio As String
    Public gsMsg_InserisciSimbolo As String
    Public gsMsg_DownloadInCorso As String
    Public gsMsg_ErroreRic As String
    ''' <summary>
    ''' This group and the two that follow hold three parallel sets of three Strings, with suffixes
    ''' 1, 2 and WL. They are separate fields and cannot be selected by a number.
    ''' </summary>
    Public gsMsg_NuovaMailAcc1 As String
    Public gsMsg_NuoveMailAcc1 As String
    Public gsMsg_NoMailAcc1 As String

    ''' <summary>
    ''' Second of the three parallel sets.
    ''' </summary>
    Public gsMsg_NuovaMailAcc2 As String
    Public gsMsg_NuoveMailAcc2 As String
    Public gsMsg_NoMailAcc2 As String

    ''' <summary>
    ''' Third of the three parallel sets.
    ''' </summary>
    Public gsMsg_NuovaMailAccWL As String
    Public gsMsg_NuoveMailAccWL As String
    Public gsMsg_NoMailAccWL As String
    Public gsMsg_NoMess As String
    Public gsMsg_DownloadEmail As String
    Public gsMsg_SpazioDiSpazio As String
    Public gsMsg_InCorso As String
    Public gsMsg_ErroreDownload As String

    ''' <summary>
    ''' Four separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_DaSpazio As String
    Public gsMsg_ASPazio As String
    Public gsMsg_CCSpazio As String
    Public gsMsg_BCCSPazio As String

    Public gsMsg_DataEOraSpazio As String
    Public gsMsg_OggettoSpazio As String
    Public gsMsg_AllegatoN As String
    Public gsMsg_InvioInCorsoAtt As String
    Public gsMsg_EMailInviata As String
    Public gsMsg_ErroreInvioEmail As String 'Errore in fase di inizializzazione invio email.
    Public gsMsg_InternetOK As String
    Public gsMsg_InternetKO As String
    Public gsMsg_ErroreSalvataggio As String
    Public gsMsg_NoALlegati As String
    Public gsMsg_NumeroSpazio As String
    Public gsMsg_AllegatiSalvati As String
    Public gsMsg_MessaggioOriginale As String
    Public gsMsg_InoltraSpazio As String
    Public gsMsg_RispostaSpazio As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_InizioMessaggio As String
    Public gsMsg_FineMessaggio As String
    Public gsMsg_NoAccountDef As String

    Public gsMsg_SelAccount As String

    ''' <summary>
    ''' Three separate account Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_Account1 As String
    Public gsMsg_Account2 As String
    Public gsMsg_AccountWL As String
    Public gsMsg_DestPrinc As String
    Public gsMsg_SelDaRubrica As String
    Public gsMsg_AggiungiMan As String
    Public gsMsg_InserisciEmail As String
    Public gsMsg_EmailNonValida As String
    Public gsMsg_AltroDestPrinc As String
    Public gsMsg_InsDestSec As String
    Public gsMsg_DestSec As String
    Public gsMsg_AltroDestSec As String
    Public gsMsg_InsDestNasc As String
    Public gsMsg_DestNasc As String
    Public gsMsg_AltroDestNasc As String
    Public gsMsg_InsOgg As String
    Public gsMsg_InsAll As String
    Public gsMsg_SelAll As String
    Public gsMsg_HaiAll As String
    Public gsMsg_FileAggALtro As String
    Public gsMsg_NuovoMessAnnullato As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_EspeakAvvioDownl As String
    Public gsMsg_DownlAnnullato As String
    Public gsMsg_ErroreInst As String
    Public gsMsg_DownlFileN As String
    Public gsMsg_PercentoAttendere As String
    Public gsMsg_ErroreDownl As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_ErroreScritt As String
    Public gsMsg_ErroreLett As String

    Public gsMsg_AnnullareDownload As String

    Public gsMsg_FileNonSalvatoSalvare As String
    Public gsMsg_FileSel As String
    Public gsMsg_ErroreSpazio As String

    Public gsMsg_FileFormatoNonGest As String
    Public gsMsg_FileNoFileTxtRtf As String
    Public gsMsg_FileSpazio As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_FileSalvato As String
    Public gsMsg_FileNomeDoc As String
    Public gsMsg_FileSalvaCome As String
    Public gsMsg_FileSelFormato As String
    Public gsMsg_FileEsistenteSovr As String
    Public gsMsg_FileNomeNonValido As String

    Public gsMsg_FileNonPuoiCancDocAp As String
    Public gsMsg_FileCancellare As String
    Public gsMsg_FileEliminato As String

    Public gsMsg_FileImpossibileEliminare As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_LeggiLicenza As String

    Public gsMsg_Licenza As String
    Public gsMsg_ContrattoNonAccettato As String
    Public gsMsg_ContrattoAccettato As String
    Public gsMsg_Nome As String
    Public gsMsg_Cognome As String
    Public gsMsg_ChiudereProgramma As String
    Public gsMsg_DatoObbligat As String

    Public gsMsg_ErroreFileWav As String
    Public gsMsg_ErroreSintesi As String
    Public gsMsg_ErroreInizBraille As String

    Public gsMsg_ObvezaPunto As String
    Public gsMsg_ObvezaCosae As String 'Cos'è
    Public gsMsg_PremiInvioPerCont As String
    Public gsMsg_SpazioPremiInvioPerTerminare As String
    Public gsMsg_SelCategoriaPP As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_SelAccountSpazio As String

    Public gsMsg_Account1NonDef As String
    Public gsMsg_AccountSalvato As String
    Public gsMsg_Account2NonDef As String

    Public gsMsg_EmailSpazio As String
    Public gsMsg_Creata As String

    Public gsMsg_DatiInseritiNonValidi As String
    Public gsMsg_EmailWLNonAncoraCreata As String
    Public gsMsg_AccountWLNonDefPremiInvio As String

    Public gsMsg_StringaVuota As String

    Public gsMsg_NumeroPagina As String

    Public gsMsg_ServeRigaBraille As String
    Public gsMsg_Risultato As String
    Public gsMsg_PrimoTermine As String
    Public gsMsg_SelOp As String
    Public gsMsg_SecondoTermine As String

    Public gsMsg_Moltiplicato As String
    Public gsMsg_Diviso As String
    Public gsMsg_Meno As String
    Public gsMsg_Piu As String
    Public gsMsg_DivPerZero As String
    Public gsMsg_SonoLe As String
    Public gsMsg_SpazioESpazio As String
    Public gsMsg_InserisciMinuti As String
    Public gsMsg_InserisciSecondi As String
    Public gsMsg_WLVersione As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_UsareSintesi As String
    Public gsMsg_SintesiScaricata As String
    Public gsMsg_NoSintesi As String
    Public gsMsg_ScaricareInstEspeak As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_UsareBraille As String
    Public gsMsg_BrailleScaricato As String
    Public gsMsg_SelBraille As String
    Public gsMsg_SpazioTrovataSuCom As String


    Public gsMsg_SpazioTrovataPuntoEscl As String
    Public gsMsg_CursoreLamp As String
    'AVVIO AUTOMATICO ALMANACCO
    Public gsMsg_AvviareWLAuto As String
    Public gsMsg_AvvioWLAuto As String
    Public gsMsg_AvvioWLNoAuto As String

    ''' <summary>
    ''' Four Strings here and three in the group after it. Each field is set on its own.
    ''' </summary>
    Public gsMsg_CartDoc As String
    Public gsMsg_CambiareCartDoc As String
    Public gsMsg_SelFileInCart As String
    Public gsMsg_ImpostareCart As String
    Public gsMsg_ComeCartDoc As String
    Public gsMsg_NuovaCartDoc As String

    Public gsMsg_CartMusica As String
    Public gsMsg_CambiareCartMusica As String
    Public gsMsg_ComeCartMusica As String
    Public gsMsg_NuovaCartMusica As String

    Public gsMsg_DisabTastoWin As String

    Public gsMsg_SelSintesi As String
    Public gsMsg_ErroreInitSintesi As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_VolumeDa As String
    Public gsMsg_SpazioASpazio As String
    Public gsMsg_ErroreVolume As String
    Public gsMsg_VelocitaDa As String
    Public gsMsg_ErroreVelocita As String


    Public gsMsg_DireCaratteri As String

    Public gsMsg_DireParole As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_InsPwd As String
    Public gsMsg_SrvSmtp As String
    Public gsMsg_SrvSmtpPorta As String
    Public gsMsg_SrvSmtpSSL As String
    Public gsMsg_SrvPop3 As String
    Public gsMsg_SrvPop3Porta As String
    Public gsMsg_SrvPop3SSL As String
    Public gsMsg_NomeCompleto As String

    Public gsMsg_PortaServerNonValida As String
    Public gsMsg_NomeNonValido As String

    Public gsMsg_SrvPop3NonValido As String
    Public gsMsg_SrvSmtpNonValido As String
    Public gsMsg_PwdNonValida As String
    Public gsMsg_SpazioNonValida As String
    Public gsMsg_AccountSpazio As String
    Public gsMsg_UsernameSpazio As String
    Public gsMsg_PasswordSpazio As String
    Public gsMsg_SrvSmtpSpazio As String

    ''' <summary>
    ''' Separate Strings for the True and False cases. Nothing here picks between them from a
    ''' Boolean.
    ''' </summary>
    Public gsMsg_SrvSmtpPortaSpazio As String
    Public gsMsg_SrvSmtpSSLTrueSpazio As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_SrvSmtpSSLFalseSpazio As String
    Public gsMsg_SrvPop3Spazio As String
    Public gsMsg_SrvPop3PortaSpazio As String
    Public gsMsg_SrvPop3SSLTrueSpazio As String
    Public gsMsg_SrvPop3SSLFalseSpazio As String
    Public gsMsg_NomeCompletoSpazio As String


    Public gsMsg_Annullare As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_DataNascitaObbl As String
    Public gsMsg_ComuneNascita As String
    Public gsMsg_ProvinciaNascita As String

    Public gsMsg_IndResidenza As String
    Public gsMsg_ComuneResidenza As String
    Public gsMsg_ProvinciaResidenza As String
    Public gsMsg_CodFisc As String

    Public gsMsg_SintassiErrata As String
    Public gsMsg_InserisciNomeUtente As String

    Public gsMsg_EmailEsisteGia As String
    Public gsMsg_LeggerePrivacy As String
    Public gsMsg_Privacy As String
    Public gsMsg_Privacy2 As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_AccettareABCD As String
    Public gsMsg_SiObbligatorio As String

    Public gsMsg_RileggerePrivacy As String
    Public gsMsg_AccettareE As String
    Public gsMsg_Riepilogo As String
    Public gsMsg_NomeSpazio As String
    Public gsMsg_CognomeSpazio As String
    Public gsMsg_DataNascitaSpazio As String
    Public gsMsg_ComuneNascitaSpazio As String

    Public gsMsg_ProvNascitaSpazio As String

    Public gsMsg_IndResidSpazio As String
    Public gsMsg_ComuneResidSpazio As String
    Public gsMsg_ProvResidSpazio As String
    Public gsMsg_CodFiscSpazio As String
    Public gsMsg_ConsensoCommSi As String
    Public gsMsg_ConsensoCommNo As String
    Public gsMsg_ConfermareRich As String
    Public gsMsg_InvioRichInCorso As String
    Public gsMsg_RichOk As String
    Public gsMsg_ErroreRich As String
    Public gsMsg_NessunaEmailsDefinita As String
    Public gsMsg_AccountDefiniti As String
    Public gsMsg_ErroreMediaPlayer As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NessunBrano As String

    Public gsMsg_FileObvezaMancanti As String

    ''' <summary>
    ''' Five separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_AvvioDownlPinoP As String
    Public gsMsg_FineDownlPinoP As String
    Public gsMsg_AvvioDecomprPinoP As String
    Public gsMsg_DecomprPinoPAnnullata As String
    Public gsMsg_FineDecomprPinoP As String

    Public gsMsg_DecomprFileSpazio As String
    Public gsMsg_VirgolaSpazioAttendere As String
    Public gsMsg_ErroreDecomprPinoP As String
    Public gsMsg_AnnullareDecomprPinoP As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NumeroErrato As String
    Public gsMsg_Max As String
    Public gsMsg_DeviInserireNumeroDa As String
    Public gsMsg_DeviInserireAlmeno8CarAN As String
    Public gsMsg_InserisciSimboloSpazio As String

    'GESTORE RUBRICA
    Public gsMsg_Indirizzo As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_Cap As String
    Public gsMsg_Citta As String
    Public gsMsg_Provincia As String
    Public gsMsg_Telefono As String
    Public gsMsg_Cellulare As String
    Public gsMsg_Email1 As String
    Public gsMsg_Email2 As String
    Public gsMsg_Note As String
    Public gsMsg_CognomeNonPuoEssereVuoto As String
    Public gsMsg_NomeNonPuoEssereVuoto As String
    Public gsMsg_ErroreInserimento As String
    Public gsMsg_InseritoOk As String
    Public gsMsg_InserimentoAnnullato As String
    Public gsMsg_SelezionaNome As String
    Public gsMsg_IndirizzoSpazio As String
    Public gsMsg_CapSpazio As String
    Public gsMsg_CittaSpazio As String
    Public gsMsg_ProvinciaSpazio As String
    Public gsMsg_TelefonoSpazio As String
    Public gsMsg_CellulareSpazio As String
    Public gsMsg_Email1Spazio As String
    Public gsMsg_Email2Spazio As String
    Public gsMsg_NoteSpazio As String
    Public gsMsg_ErroreConsultazione As String
    Public gsMsg_DatiSpazio As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NessunaEmailPerQuestoNome As String

    Public gsMsg_ErroreModifica As String
    Public gsMsg_ModificaOk As String
    Public gsMsg_ModificaAnnullata As String

    Public gsMsg_NonPuoiEliminarmi As String
    Public gsMsg_Eliminare As String
    Public gsMsg_ErroreEliminazione As String
    Public gsMsg_EliminazioneOk As String
    'MESSAGGI TASTIERA BRAILLE
    Public gsMsg_VaAlLivelloSuperiore As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_SpazioMaiuscola As String
    Public gsMsg_Spazio As String
    Public gsMsg_ErroreCreazioneFileAudio As String
    Public gsMsg_CreazioneFileAudioOk As String

    ''' <summary>
    ''' Each symbol has its own String field. Elenco_Simboli_speciali is a Char array declared
    ''' further down and is not filled from these here.
    ''' </summary>
    Public gsMsg_Virgola As String
    Public gsMsg_PuntoEVirgola As String
    Public gsMsg_Punto As String
    Public gsMsg_DuePunti As String
    Public gsMsg_Virgolette As String
    Public gsMsg_Apostrofo As String
    Public gsMsg_AperteVirgolette As String
    Public gsMsg_ChiuseVirgolette As String
    Public gsMsg_PuntoEsclamativo As String
    Public gsMsg_PuntoDiDomanda As String
    Public gsMsg_TondaAperta As String
    Public gsMsg_TondaChiusa As String
    Public gsMsg_QuadraAperta As String
    Public gsMsg_QuadraChiusa As String
    Public gsMsg_GraffaAperta As String
    Public gsMsg_GraffaChiusa As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_AGrave As String
    Public gsMsg_EGrave As String
    Public gsMsg_EAcuta As String
    Public gsMsg_IGrave As String
    Public gsMsg_OGrave As String
    Public gsMsg_UGrave As String
    Public gsMsg_ACirconfl As String
    Public gsMsg_ECirconfl As String
    Public gsMsg_ICirconfl As String
    Public gsMsg_OCirconfl As String
    Public gsMsg_UCirconfl As String
    Public gsMsg_ADieresi As String
    Public gsMsg_EDieresi As String
    Public gsMsg_IDieresi As String
    Public gsMsg_ODieresi As String
    Public gsMsg_UDieresi As String
    Public gsMsg_CCediglia As String
    Public gsMsg_NTilde As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_Lira As String
    Public gsMsg_Dollaro As String
    Public gsMsg_Percento As String
    Public gsMsg_EComm As String
    Public gsMsg_Barra As String
    Public gsMsg_Grado As String
    Public gsMsg_Paragrafo As String
    Public gsMsg_Chiocciola As String
    Public gsMsg_Cancelletto As String
    Public gsMsg_Asterisco As String
    Public gsMsg_Uguale As String
    Public gsMsg_Sottolineato As String
    Public gsMsg_Circonflesso As String
    Public gsMsg_ControBarra As String
    Public gsMsg_BarraVert As String
    Public gsMsg_Euro As String
    'MESSAGGI AGGIORNAMENTO
    Public gsMsg_VerificaAgg As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_AggNonScaricabile As String
    Public gsMsg_AggAnnullato As String

    Public gsMsg_TrovatoAgg As String
    Public gsMsg_AggInCorso As String
    Public gsMsg_WLAggiornato As String
    Public gsMsg_ScaricamInCorso As String
    Public gsMsg_AggOk As String
    Public gsMsg_ErroreAgg As String
    'MESSAGGI DELLA RICERCA SISTEMA
    Public gsMsg_LetturaSpazio As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_RicercaAnnullata As String
    'MESSAGGI DI WIKIPEDIA
    Public gsMsg_CaricamentoInCorso As String
    Public gsMsg_ErroreAccessoSito As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_StazionePartenza As String
    Public gsMsg_StazioneArrivo As String
    Public gsMsg_ScrivereCitta As String
    Public gsMsg_SelOrario As String
    Public gsMsg_OrarioDeiTreniSpazio As String
    'MESSAGGI DEL Somministratore eventi
    Public gsMsg_Intervallo1 As String
    ''' <summary>
    ''' Numbered names in separate fields, not an array, so an item cannot be picked by its number
    ''' without a Select Case or an array built from them.
    ''' </summary>
    Public gsMsg_Intervallo2 As String
    Public gsMsg_Intervallo3 As String
    Public gsMsg_Intervallo4 As String
    Public gsMsg_Intervallo5 As String

    Public gsMsg_SelLink As String
    Public gsMsg_SelIntestazione As String
    'MESSAGGI DEI SEGNALIBRI
    Public gsMsg_ErroreCreazSegnalibri As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_ErroreSalvataggSegnalibri As String
    Public gsMsg_ErroreLetturaSegnalibri As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_RecordsSpazio As String
    Public gsMsg_LivelloSpazio As String
    Public gsMsg_SpazioRecord As String
    Public gsMsg_SuggTessereBraille As String
    Public gsMsg_FineLivello As String
    Public gsMsg_SpazioTempo As String
    Public gsMsg_GameOverTempo As String
    Public gsMsg_NuovoRecordLivello As String
    ''' <summary>
    ''' A menu String placed among message Strings. Its placement has no effect on how it is used.
    ''' </summary>
    Public gsMenu_Corriere As String
    Public gsMenu_LeggiArticolo As String
    Public gsMenu_TornaAllaPrimaPagina As String
    Public gsMenu_SelezionaArticolo As String
    Public gsMenu_IlMeteo As String
    Public gsMenu_IlMeteoCambiaLocalitaItalia As String
    Public gsMenu_IlMeteoCambiaLocalitaEstero As String
    ''' <summary>
    ''' An array declared among Strings, Nothing until assigned.
    ''' </summary>
    Public PaesiPerMeteo() As String
    Public gsMsg_InserisciLocalita As String
    Public gsMsg_SelOraSpazio As String
    Public gsMsg_SelMinutiSpazio As String
    Public gsMsg_SelSecondiSpazio As String

    ''' <summary>
    ''' Seven separate fields in the order Domenica to Sabato. Being fields, not an array, they
    ''' cannot be picked with a DayOfWeek value without a Select Case or an array built from them.
    ''' </summary>
    Public gsMsg_Domenica As String
    Public gsMsg_Lunedi As String
    Public gsMsg_Martedi As String
    Public gsMsg_Mercoledi As String
    Public gsMsg_Giovedi As String
    Public gsMsg_Venerdi As String
    Public gsMsg_Sabato As String
    ''' <summary>
    ''' Twelve separate fields. DateTime.Month runs from 1 to 12, so an array built from them in
    ''' this order would be indexed with Month - 1.
    ''' </summary>
    Public gsMsg_Gennaio As String
    Public gsMsg_Febbraio As String
    Public gsMsg_Marzo As String
    Public gsMsg_Aprile As String
    Public gsMsg_Maggio As String
    Public gsMsg_Giugno As String
    Public gsMsg_Luglio As String
    Public gsMsg_Agosto As String
    Public gsMsg_Settembre As String
    Public gsMsg_Ottobre As String
    Public gsMsg_Novembre As String
    Public gsMsg_Dicembre As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_Gradi As String
    Public gsMsg_KmOrari As String
    Public gsMsg_Vento As String
    Public gsMsg_Precipitazioni As String
    Public gsMsg_Pressione As String
    Public gsMsg_QuotaZeroGradi As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_PagineBianche As String
    Public gsMsg_ScrivereNomeCognomeORagioneSociale As String
    Public gsMsg_ChiSpazio As String
    Public gsMsg_DoveSpazio As String
    Public gsMenu_ElencoRisultati As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_RicercaPerDuePunti As String
    Public gsMsg_Numero As String
    Public gsMsg_ScrivereNumTelOFax As String
    Public gsMsg_ScrivereViaENumeroCivico As String

    ''' <summary>
    ''' Identifiers in Visual Basic ignore case, so gsmenu_Italia and gsMenu_Italia are the same
    ''' name. A new field that differs from an existing one only in case is a duplicate declaration.
    ''' </summary>
    Public gsmenu_Italia As String
    Public gsmenu_Estero As String


    ''' <summary>
    ''' The lower-case gsmenu_ and gsmsg_ prefixes name fields like any other, since case is
    ''' ignored.
    ''' </summary>
    Public gsmenu_ImpostazioniCarattere As String
    Public gsmsg_SelezionaDimensioneCarattere As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_Scansione As String

    Public gsMenu_ScansioneERiconoscimento As String
    Public gsMenu_ScansioneERiconoscimentoTabella As String
    Public gsMenu_ScansioneESalvataggioImmagine As String
    Public gsMenu_ScansioneESalvataggioPDF As String
    Public gsMenu_RiconoscimentoTestoDaFilePDFoImmagine As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_YouTube As String
    Public gsMenu_NavigazioneLibera As String
    Public gsMenu_RiconoscimentoVocale As String


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_ImpostazioniModalitaPosta As String
    Public gsmsg_EmailSemplifiedQuestion As String

    ''' <summary>
    ''' Two separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_Maggiore As String
    Public gsMsg_Minore As String

    Public gsMsg_CosaCerchi As String
    ''' <summary>
    ''' The single As clause at the end applies to every name, so all three are String.
    ''' </summary>
    Public gsMenu_MPSkipFW, gsMenu_MPSkipBW, gsMenu_MPPlayPausa As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_FlashPlayerAvvioDownl As String
    Public gsMsg_CittaNonPuoEssereVuoto As String
    Public gsMenu_RicercaNominativo As String
    ''' <summary>
    ''' No underscore after gsMenu, unlike most menu fields. gsMenu_Italiano would be a different
    ''' name.
    ''' </summary>
    Public gsMenuItaliano As String
    Public gsMenuInglese As String
    Public gsMenuCroato As String
    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GESTIONE FILE
    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public gsMenu_AggiungiFileAllaSelezione As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_Elimina As String
    Public gsMenu_Rinomina As String
    ''' <summary>
    ''' The fields here come in adjacent pairs, and each pair is two independent Strings.
    ''' </summary>
    Public gsMsg_SpazioSelezionati As String
    Public gsMsg_SpazioCopiato As String
    Public gsMsg_SpazioCopiati As String
    Public gsMsg_SpazioTagliato As String
    Public gsMsg_SpazioTagliati As String
    Public gsMsg_SpazioIncollato As String
    Public gsMsg_SpazioIncollati As String
    Public gsMsg_spazioEliminato As String
    Public gsMsg_spazioEliminati As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_File As String
    Public gsMsg_Elemento As String
    Public gsMsg_Elementi As String
    Public gsMsg_NessunFileNellaCartella As String
    Public gsMsg_SpazioInsufficientePerLaCopiaSuDisco As String
    Public gsMenu_Proprieta As String
    Public gsMenu_GestioneFile As String
    Public gsMsg_CambiareCartellaDestinazione As String
    Public gsMsg_CartellaSpazio As String
    Public gsMsg_SpazioGiaEsistenteSovrascrTuttiFile As String

    Public gsMsg_CopiaCartellaSpazio As String
    Public gsMsg_SpazioInCorsoAttendere As String
    Public gsMsg_SpazioGiaEsistenteSovrascrivere As String
    Public gsMsg_CopiaFileSpazio As String
    Public gsMsg_SelezionareUnElDaRinom As String
    Public gsMsg_SelezionareUnSoloElDaRinom As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_SpazioGiaEsistente As String
    Public gsMsg_SpazioRinominatoComeSpazio As String

    Public gsMsg_DimensioneSpazio As String
    ''' <summary>
    ''' Nothing here fixes whether a kilobyte is 1000 or 1024 bytes. With 1024, 3145728 bytes is
    ''' 3145728 / 1048576 = 3 megabytes.
    ''' </summary>
    Public gsMsg_SpazioMegaBytes As String
    Public gsMsg_SpazioKiloBytes As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_NuovaCartella As String
    Public gsMsg_NomeCartellaNonValido As String
    Public gsMsg_ErroreCreazioneCartella As String
    Public gsMsg_NuovaCartellaCreata As String
    Public gsMsg_ElaborazioneInCorsoAttendere As String
    Public gsMsg_ErroreDuranteElaborazione As String
    Public gsMsg_NonPuoiEliminareQuestoElemento As String
    Public gsmsg_spazioSelezionatoDomanda As String
    Public gsmsg_spazioSelezionatiDomanda As String


    'MESSAGGI CROATO()
    Public gsMsg_Croatian_C_Caron As String
    ''' <summary>
    ''' Five separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_Croatian_C_Acuta As String
    Public gsMsg_Croatian_D_Strike As String
    Public gsMsg_Croatian_S_Caron As String
    Public gsMsg_Croatian_Z_Caron As String

    Public gsMenu_DoveMiTrovoCartellaCorrente As String
    Public gsMenu_SeiInCartella As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsmsg_MediaPlayerLimitedListenTime As String

    Public gsMsg_TempoDiAscolto As String
    Public gsMenu_TuttiGliAppuntamentiDaOggi As String
    Public gsMsg_OreSpazio As String

    ''' <summary>
    ''' These two and gsMsg_Benvenuto_Maestro_3 and gsMsg_Aiuto_Maestro_3 further down are separate
    ''' pairs. Nothing in this module chooses between them by the device flags.
    ''' </summary>
    Public gsMsg_Benvenuto_Maestro_Plus As String
    Public gsMsg_Aiuto_Maestro_Plus As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_AcquisizioneInCorsoAttendere As String
    Public gsMsg_ConversioneInCorsoAttendere As String
    Public gsMsg_PaginaVuota As String

    Public gsMsg_Benvenuto_Winlucy_Reader As String

    'MAESTRO
    Public gsMsg_Velocita As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_Volume As String
    Public gsMenu_ImpostazioniScanner As String
    'Maestro Plus
    Public gsMenu_CreaMp3 As String 'Registra in MP3
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NomeFileMp3 As String 'Inserisci il nome del file mp3:
    Public gsMsg_VerrannoCreatiSpazio As String
    Public gsMsg_SpazioFileMp3Continuare As String
    Public gsMsg_CreazioneMp3Spazio As String
    Public gsMsg_CopiareGliMp3SuDiscoRimovSpazio As String
    Public gsMsg_ChiavettaNonTrovata As String
    Public gsMsg_CopiareGliMp3SuDiscoRimovPuntoDiDomanda As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_VaAiDocumentiWL As String
    Public gsMsg_VaAllaMusicaWL As String
    Public gsMsg_VaAgliMp3WL As String
    Public gsMenu_TuttoMaiuscolo As String
    Public gsMenu_EliminaSillabazione As String
    Public gsMenu_EliminaTuttiGliAcapoSenzaPuntoFermo As String
    Public gsMenu_IlGazzettino As String
    Public gsMenu_IlMessaggero As String
    Public gsMenu_IlMattino As String
    Public gsMenu_IlCorriereAdriatico As String
    Public gsMenu_IlNuovoQuotidianoDiPuglia As String
    ''' <summary>
    ''' No underscore after gsMenu, like gsMenuItaliano.
    ''' </summary>
    Public gsMenuSpagnolo As String

    ''' <summary>
    ''' These three have neither a gsMsg_ nor a gsMenu_ prefix. Names must be written exactly as
    ''' declared, apart from case.
    ''' </summary>
    Public gsErroreScansione As String
    Public gsSpazioNonInstallato As String
    Public gsSpazioNonCollegato As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsVerificaGiornaliDisponibiliAttendere As String
    Public gsScaricamentoGiornaleAttendere As String
    Public gsNessunGiornaleDisponibile As String
    Public gsSelezionaGiornale As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsEstrazioneSpazio As String
    Public gsErroreEstrazione As String
    Public gsSelezionaArea As String
    Public gsElaborazioneDati As String
    Public gsErroreElaborazioneDati As String
    Public gsSelezionaSezione As String
    Public gsSelezionaArticolo As String
    Public gsOggiSpazio As String

    'nuove stringe al 16/03/2015
    Public gsMenu_Skype As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_SkypeContatti As String
    Public gsMenu_SkypeRicercaContatto As String
    Public gsMenu_SkypeStato As String
    Public gsMenu_SkypeTerminaChiamataInCorso As String
    Public gsMenu_SkypeEsci As String

    ''' <summary>
    ''' Five status Strings as separate fields, so mapping a status value to one of them needs a
    ''' Select Case.
    ''' </summary>
    Public gsMsg_SkypeStatoAssente As String
    Public gsMsg_SkypeStatoNonDisturbare As String
    Public gsMsg_SkypeStatoNonDisponibile As String
    Public gsMsg_SkypeStatoNonInLinea As String
    Public gsMsg_SkypeStatoInLinea As String
    Public gsMsg_SkypeComandoUtenteChiama As String
    Public gsMsg_SkypeComandoUtenteInviaMessaggio As String
    Public gsMsg_SkypeComandoUtenteConsultaProfilo As String
    Public gsMsg_SkypeVuoleAmiciziaConfermare As String
    Public gsMsg_SkypeHaiRifiutatoAmiciziaCon As String
    Public gsMsg_SkypeHaiAccettatoAmiciziaCon As String
    Public gsMsg_SkypeMessaggioDa As String
    Public gsMsg_SkypeScriviRisposta As String
    Public gsMsg_SkypeMessaggioInviatoA As String
    Public gsMsg_SkypeErroreInvioMessaggioA As String
    Public gsMsg_SkypeMEssaggioNonPuoEssereVuoto As String
    Public gsMsg_SkypeSpazioEACCSpazio As String
    Public gsMsg_SkypeChiamataDa As String
    Public gsMsg_SkypePuntoSpazioRispondere As String
    Public gsMsg_SkypeChiamataTerminataCon As String
    Public gsMsg_SkypeSpazioRifiutata As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_SkypeVuoiChiamare As String
    Public gsMsg_SkypeInChiamata As String
    Public gsMsg_SkypeScriviMessaggio As String
    Public gsMsg_SkypeVuoiChiedereAmiciziaASpazio As String
    Public gsMsg_SkypeRichiestaAmiciziaASpazio As String
    Public gsMsg_SkypeEGiaNeiTuoiContatti As String
    Public gsMsg_SkypeIlTuoStatoE As String
    Public gsMsg_SkypePuntoSpazioCambiare As String
    Public gsMsg_SkypeAvvioDiSkypeAttendere As String
    Public gsMsg_SkypeErroreAvvioSkype As String
    Public gsMsg_SkypeAvviato As String
    Public gsMsg_SkypeNessunContattoTrovato As String
    Public gsMsg_SkypeChiamataTerminata As String
    Public gsMsg_SkypeNessunaChiamataInCorso As String
    Public gsMenu_SkypeStoricoChat As String

    ''' <summary>
    ''' Five separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_Skype_Buddy_Status_DeletedFriend As String
    Public gsMsg_Skype_Buddy_Status_Friend As String
    Public gsMsg_Skype_Buddy_Status_NeverBeenFriend As String
    Public gsMsg_Skype_Buddy_Status_PendingAuthorization As String
    Public gsMsg_Skype_Buddy_Status_Unknown As String


    ''' <summary>
    ''' Five separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_Skype_Message_Status_Unknown As String
    Public gsMsg_Skype_Message_Status_Sending As String
    Public gsMsg_Skype_Message_Status_Sent As String
    Public gsMsg_Skype_Message_Status_Received As String
    Public gsMsg_Skype_Message_Status_Read As String

    Public gsMsg_SkypeComandoUtenteElimina As String

    'comandi Maestro
    Public gsMsg_MaestroCmd_CopiaTesto As String
    ''' <summary>
    ''' If compared with recognised speech text using =, the match is exact and, under Option
    ''' Compare Binary, case-sensitive.
    ''' </summary>
    Public gsMsg_MaestroCmd_CopiaTabella As String
    Public gsMsg_MaestroCmd_LeggiTesto As String
    Public gsMsg_MaestroCmd_PiuAlto As String
    Public gsMsg_MaestroCmd_PiuBasso As String
    Public gsMsg_MaestroCmd_PiuLento As String
    Public gsMsg_MaestroCmd_PiuVeloce As String
    Public gsMsg_MaestroCmd_LeggiAvanti As String
    Public gsMsg_MaestroCmd_LeggiIndietro As String
    Public gsMsg_MaestroCmd_AvantiDiUnaPagina As String
    Public gsMsg_MaestroCmd_IndietroDiUnaPagina As String
    Public gsMsg_MaestroCmd_VelocitaMassima As String
    Public gsMsg_MaestroCmd_VelocitaMinima As String
    Public gsMsg_MaestroCmd_VelocitaNormale As String
    Public gsMsg_MaestroCmd_VolumeMinimo As String
    Public gsMsg_MaestroCmd_VolumeMedio As String
    Public gsMsg_MaestroCmd_VolumeMassimo As String
    Public gsMsg_MaestroCmd_InizioDocumento As String
    Public gsMsg_MaestroCmd_FineDocumento As String
    Public gsMsg_MaestroCmd_ComandoAiuto As String
    Public gsMsg_MaestroCmd_DireComando As String
    Public gsMsg_MaestroCmd_NonRiconosciuto As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_HaiGiaUnAccountWinLucy As String
    Public gsMsg_CreareNuovoAccountWinLucy As String

    'nuove stringhe al 30/06/2016
    Public gsmsg_NessunaRigaBrailleTrovataInvio As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsmsg_DisabilitareRicercaAutomaticaBrailleAllAvvio As String
    Public gsmsg_SelezionaPuntiBraille As String

    'aggiunti il 02/02/2017 per internet
    Public gsMenu_PaginaWebPrecedente As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_PaginaWebSuccessiva As String
    Public gsMenu_NuovoIndirizzoWeb As String
    Public gsMenu_AggiungiAiPreferiti As String
    Public gsmsg_IndirizzoInternet As String
    Public gsmsg_NessunaRispostaDalServerDopo As String
    Public gsmsg_DownloadFileNonConsentito As String
    Public gsmsg_RispostaDelServer As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsmsg_AggiuntoAiPreferiti As String
    Public gsmsg_GiaNeiPreferiti As String
    Public gsmsg_SelezionaCampo As String
    Public gsmsg_NessunLinkTrovato As String
    Public gsmsg_NessunCampoTrovato As String
    Public gsmsg_Attivo As String
    Public gsmsg_NonAttivo As String
    Public gsmsg_Disabilitato As String
    Public gsmsg_SolaLettura As String


    'aggiunti il 14/02/2019 per il gioco della Briscola
    Public gsMenu_GamesBriscola As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsmsg_CosaGiochi As String
    Public gsmsg_Computergioca As String
    Public gsmsg_VuoiUscireDallaBriscola As String
    Public gsmsg_ComputerVince As String
    Public gsmsg_Hai As String
    Public gsmsg_Punti As String
    Public gsmsg_VinciCon As String
    Public gsmsg_su As String
    Public gsmsg_ePerdePunto As String
    Public gsmsg_eVincePunto As String
    Public gsmsg_FinePartitaHaiVintoCon As String
    Public gsmsg_FinePartitaPareggioBravo As String
    Public gsmsg_FinePartitaSpiacenteHaVintoIlPcCon As String
    Public gsmsg_VuoiGiocareAncora As String
    Public gsmsg_Bravissimo As String
    Public gsmsg_Riprova As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_NessunaImmagineInCartella As String
    Public gsMsg_Immagini As String
    Public gsMsg_CartImmagini As String
    Public gsMsg_CambiareCartImmagini As String
    Public gsMsg_ComeCartImmagini As String
    Public gsMsg_NuovaCartImmagini As String
    Public gsMsg_NonLetto As String
    Public gsMsg_Allegato As String
    Public gsMsg_Allegati As String

    ''' <summary>
    ''' Ten separate Strings, and four more after them. An array built from them would be needed to
    ''' pick one by index.
    ''' </summary>
    Public gsMsg_CartaDueDi As String
    Public gsMsg_CartaTreDi As String
    Public gsMsg_CartaQuattroDi As String
    Public gsMsg_CartaCinqueDi As String
    Public gsMsg_CartaSeiDi As String
    Public gsMsg_CartaSetteDi As String
    Public gsMsg_CartaFanteDi As String
    Public gsMsg_CartaCavalloDi As String
    Public gsMsg_CartaReDi As String
    Public gsMsg_CartaAssoDi As String

    ''' <summary>
    ''' Four separate Strings, each Nothing until assigned.
    ''' </summary>
    Public gsMsg_SemeBastoni As String
    Public gsMsg_SemeCoppe As String
    Public gsMsg_SemeDenari As String
    Public gsMsg_SemeSpade As String
    Public gsMenu_Ultime2CarteMazzo As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMsg_AvviaLetturaAutomaticoDopoScansione As String
    Public gsMsg_SelezionaScanner As String
    Public gsMsg_SelezionaEmail As String

    Public gsMsg_MaestroCmd_ComandoSpegniMaestro As String
    Public gsMsg_MaestroNessunTestoDaLeggere As String
    Public gsMsg_MaestroAttendere As String
    Public gsMenu_StampaInNero As String
    Public gsMsg_StampaInNeroTestoInviatoAllaStampante As String
    Public gsMsg_StampaInNeroErroreInvioTestoAllaStampante As String
    Public gsMsg_StampaInNeroSelezionaStampante As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_AudioLibri As String
    Public gsMenu_AudioLibriLettoreAudiolibri As String
    Public gsMenu_AudioLibriLibroParlatoFeltre As String
    Public gsMenu_AudioLibriLibroParlatoUic As String
    Public gsMsg_VuoiContinuareALeggere As String
    Public gsMsg_SelezionaLibro As String
    Public gsMsg_SelezionaCapitolo As String
    Public gsMsg_ErroreFileSMIL As String
    Public gsMsg_FineDelLibro As String
    Public gsMsg_NessunAudiolibroNellaCartellaAudiolibri As String
    Public gsMsg_ErroreLetturaFileMp3Audiolibro As String
    Public gsMenu_IscrivitiAlGruppoSuWinLucy As String
    Public gsMenu_Almanacco As String
    Public gsMsg_VuoiAlmanaccoAllAvviodiWinLucy As String
    Public gsMsg_AvviaLetturaAutomaticaAlmanacco As String
    Public gsMenu_Inserisciallegato As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gsMenu_StampaInBraille As String
    Public gsMsg_NumeroCaratteriPerRiga As String
    Public gsMsg_NumeroRighePerPagina As String
    Public gsMsg_NumeroPolliciLarghezzaFoglio As String
    Public gsMsg_NumeroPolliciLunghezzaFoglio As String
    Public gsMsg_SelezionaTipoStampanteBraille As String
    Public gsMsg_SelezionaNomeStampanteBraille As String
    Public gsMsg_VuoiINumeridiPagina As String
    Public gsMsg_VuoiIScrivertiAlGruppoWL As String
    Public gsMsg_RispMsgVuotoEmailIscrizioneGruppoWL As String
    Public gsMenu_IscrivitiAllaNewsLetterSuWinLucy As String
    Public gsMsg_VuoiIScrivertiAllaNewsLetterSuWL As String
    ''' <summary>
    ''' No underscore after gsMenu, like the other language names.
    ''' </summary>
    Public gsMenuFrancese As String
    Public gsMenu_LibriDiTesto As String
    Public gsMenuTelebook As String
    Public gsMsg_VerrannoStampateSpazio As String
    Public gsMsg_SpazioPagineInBrailleContinuare As String
    Public gsMenuAlbanese As String
    Public gsMenu_EmailMsgRispondiATutti As String
    Public gsMenu_DisiscrivitiDalGruppoSuWinLucy As String
    Public gsMenu_AvviaSessioneRemota As String
    Public gsMsg_AnnullareIscrizioneAlGruppoWL As String
    ''' <summary>
    ''' No underscore after gsMsg. gsMsg_TuttiICampi would be a different field.
    ''' </summary>
    Public gsMsgTuttiICampi As String
    Public gsMsgSelezionaDestinatario As String

   ''' <summary>
   ''' The keyword written in lower case is the same as Public, since Visual Basic ignores case.
   ''' </summary>
   public gsMenu_AltreImpostazioni As String
   public gsMsg_VuoiWinLucyTuttoSchermoPrimoPiano As String
   Public gsMsg_VuoiWinLucyConMenuRidottiPerLaScuola As String

   ''' <summary>
   ''' Nothing until assigned.
   ''' </summary>
   Public gsMenu_WebRadio As String
   Public gsMenu_Radio24 As String
   Public gsMenu_RicercaPerGenere As String
   Public gsMenu_RicercaPerCanzoneInOnda As String
   Public gsMenu_RicercaGenerica As String
   Public gsMenu_RicercaTop500Radio As String
   Public gsMenu_RicercaUnaRadioACaso As String
   ''' <summary>
   ''' Four separate Strings, each Nothing until assigned.
   ''' </summary>
   Public gsMsg_spazioTrovato As String
   Public gsMsg_spazioTrovati As String
   Public gsMsg_spazioTrovata As String
   Public gsMsg_spazioTrovate As String
   Public gsMsg_InserisciCanzone As String
   Public gsMsg_DownloadFileInCorso As String
   public gsMsg_RicercaGeneriInCorso As String
   public gsMsg_RicercaRadioInCorso As String
   public gsMsg_AvvioDownloadPregoAttendere As String
   public gsMsg_ScaricamentoPlaylistInCorso As String
   public gsMsg_NessunaRadioTrovataPremiInvio As String
   ''' <summary>
   ''' Nothing until assigned.
   ''' </summary>
   public gsMenu_OfferteProdottiGarrovel As String
   public gsMsg_EliminareDestinatariEmailDallElenco As String
   public gsMsg_PremiInvioPerRiavviareWinLucy As String
   public gsMenu_Presentazioni As String
   public gsMenu_EmailArchivioRicevute As String
   public gsMenu_EmailArchivioInviate As String
   ''' <summary>
   ''' Nothing until assigned.
   ''' </summary>
   Public gsMenu_EmailArchiviaMessaggio As String
   Public gsMenu_GamesSlotMachine As String
   public gsMenu_RivisteTORVEVO As String
   public gsMenu_RivisteLFO As String
   public gsMenu_LaStampa As String
   public gsMenu_LAdige As String

   ''' <summary>
   ''' Nothing until assigned.
   ''' </summary>
   Public gsMsg_Benvenuto_Maestro_3 As String
   Public gsMsg_Aiuto_Maestro_3 As String


    'ELENCO DEI MENU
    Public Elenco_Menu_principale() As String
    ''' <summary>
    ''' Filling one of these arrays copies each String reference as it is at that moment. Assigning
    ''' a new text to a gsMenu_ field later does not change an array item already filled from it, so
    ''' the array must be rebuilt to pick up a new language.
    ''' </summary>
    Public Elenco_Menu_Editor() As String
    Public Elenco_Menu_Editor_Scansione() As String

    'vedi funzione AggiornaMenuBraille
    Public Elenco_Menu_Editor_Documento() As String
    ''' <summary>
    ''' Length is one more than UBound, so an array with 5 items has UBound 4 and valid indexes 0 to
    ''' 4.
    ''' </summary>
    Public Elenco_Menu_Editor_Modifica() As String
    Public Elenco_Menu_Editor_Vai() As String
    Public Elenco_Menu_Editor_Leggi() As String
    Public Elenco_Menu_Editor_Segnalibri() As String
    Public Elenco_Menu_Organizer() As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public Elenco_Menu_Rubrica() As String

    Public Elenco_Menu_Agenda() As String

    Public Elenco_Menu_Email() As String

    Public Elenco_Menu_Messaggio_Modifica() As String
    Public Elenco_Menu_Messaggio_Vai() As String
    Public Elenco_Menu_Messaggio_Leggi() As String

    ''' <summary>
    ''' Seven arrays, one for each list, each filled and sized on its own.
    ''' </summary>
    Public Elenco_Menu_Email_Lista_Messaggi() As String
    Public Elenco_Menu_Email_Ricevuta_Messaggio() As String
    Public Elenco_Menu_Email_Inviata_Messaggio() As String
    Public Elenco_Menu_Email_InUscita_Messaggio() As String
    Public Elenco_Menu_Email_Bozze_Messaggio() As String
    Public Elenco_Menu_Email_Eliminata_Messaggio() As String
    Public Elenco_Menu_Email_Edit_Nuovo_Messaggio() As String
    Public Elenco_Menu_Impostazioni() As String
    Public Elenco_Menu_Media() As String
    Public Elenco_Menu_MediaPlayer() As String
    Public Elenco_Menu_Internet() As String
    Public Elenco_Menu_Cultura() As String
    Public Elenco_Menu_Skype() As String
    ''' <summary>
    ''' From here each area has five arrays: a base list plus Documento, Modifica, Vai and Leggi. A
    ''' new area following the same layout needs all five.
    ''' </summary>
    Public Elenco_Menu_Internet_Wikipedia() As String
    Public Elenco_Menu_Internet_Wikipedia_Documento() As String
    Public Elenco_Menu_Internet_Wikipedia_Modifica() As String
    Public Elenco_Menu_Internet_Wikipedia_Vai() As String
    Public Elenco_Menu_Internet_Wikipedia_Leggi() As String
    Public Elenco_Menu_Internet_Televideo() As String
    Public Elenco_Menu_Internet_Televideo_Documento() As String
    Public Elenco_Menu_Internet_Televideo_Modifica() As String
    Public Elenco_Menu_Internet_Televideo_Vai() As String
    Public Elenco_Menu_Internet_Televideo_Leggi() As String
    Public Elenco_Menu_Internet_FS() As String
    Public Elenco_Menu_Internet_FS_Documento() As String
    Public Elenco_Menu_Internet_FS_Modifica() As String
    Public Elenco_Menu_Internet_FS_Vai() As String
    Public Elenco_Menu_Internet_FS_Leggi() As String
    Public Elenco_Menu_Internet_Browser_Libero() As String
    Public Elenco_Menu_Internet_Browser_Libero_Documento() As String
    Public Elenco_Menu_Internet_Browser_Libero_Modifica() As String
    Public Elenco_Menu_Internet_Browser_Libero_Vai() As String
    Public Elenco_Menu_Internet_Browser_Libero_Leggi() As String
    Public Elenco_Menu_Internet_Giornale() As String
    Public Elenco_Menu_Internet_Giornale_Documento() As String
    Public Elenco_Menu_Internet_Giornale_Modifica() As String
    Public Elenco_Menu_Internet_Giornale_Vai() As String
    Public Elenco_Menu_Internet_Giornale_Leggi() As String
    Public Elenco_Menu_Internet_IlMeteo() As String
    Public Elenco_Menu_Internet_IlMeteo_Documento() As String
    Public Elenco_Menu_Internet_IlMeteo_Modifica() As String
    Public Elenco_Menu_Internet_IlMeteo_Vai() As String
    Public Elenco_Menu_Internet_IlMeteo_Leggi() As String

    Public Elenco_Menu_Internet_PagineBianche() As String
    Public Elenco_Menu_Internet_PagineBianche_Documento() As String
    Public Elenco_Menu_Internet_PagineBianche_Modifica() As String
    Public Elenco_Menu_Internet_PagineBianche_Vai() As String
    Public Elenco_Menu_Internet_PagineBianche_Leggi() As String

    ''' <summary>
    ''' This area has a single array, not the five used by its neighbours.
    ''' </summary>
    Public Elenco_Menu_Internet_YouTube() As String

    Public Elenco_Menu_Internet_IlGazzettino() As String
    Public Elenco_Menu_Internet_IlGazzettino_Documento() As String
    Public Elenco_Menu_Internet_IlGazzettino_Modifica() As String
    Public Elenco_Menu_Internet_IlGazzettino_Vai() As String
    Public Elenco_Menu_Internet_IlGazzettino_Leggi() As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public Elenco_Menu_Giochi() As String
    Public Elenco_Menu_FunzionidiServizio() As String
    ''' <summary>
    ''' A Char array, unlike the String lists around it.
    ''' </summary>
    Public Elenco_Simboli_speciali() As Char
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public Elenco_Menu_Manuale() As String
    Public Elenco_Menu_VisualizzaTesto() As String
    Public Elenco_Menu_VisualizzaTesto_Vai() As String
    Public Elenco_Menu_VisualizzaTesto_Leggi() As String
    Public Elenco_Menu_EsciDaWinLucy() As String
    Public Elenco_Categorie_Obveza() As String
    Public Elenco_Menu_GestioneFile() As String
    Public Elenco_Menu_Audiolibri() As String
    Public Elenco_Menu_LibriDiTesto() As String

    ''' <summary>
    ''' Both fields are String, since the closing As clause covers every name on the line.
    ''' </summary>
    Public gsConnectionStateString, gsConnectionQualityString As String

    ''' <summary>
    ''' Nothing until assigned. Directory.CreateDirectory creates every missing parent in the path,
    ''' so one call is enough for a nested folder.
    ''' </summary>
    Public CARTELLA_DOCUMENTI_PERSONALI As String
    Public CARTELLA_DOCUMENTI_DEFAULT As String
    Public CARTELLA_MUSICA_DEFAULT As String
    Public CARTELLA_IMMAGINI_DEFAULT As String
    Public CARTELLA_PRESENTAZIONI_DEFAULT As String
    Public CARTELLA_AUDIOLIBRI_DEFAULT As String
    Public CARTELLA_IMPOSTAZIONI As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public CARTELLA_SUONI As String
    Public CARTELLA_OBVEZA As String
    Public CARTELLA_ESPEAK As String
    Public CARTELLA_MP3 As String
    Public CARTELLA_WLUPDATE As String
    Public CARTELLA_GIORNALI As String
    ''' <summary>
    ''' Nothing until assigned. Path.Combine joins a subfolder name onto it, and throws
    ''' ArgumentNullException while it is still Nothing.
    ''' </summary>
    Public CARTELLA_POSTA As String
    Public CARTELLA_POSTA_RICEVUTE As String
    Public CARTELLA_POSTA_INVIATE As String
    Public CARTELLA_POSTA_INUSCITA As String
    Public CARTELLA_POSTA_BOZZE As String
    Public CARTELLA_POSTA_ELIMINATA As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public CARTELLA_ARCHIVIO_POSTA_RICEVUTE As String
    Public CARTELLA_ARCHIVIO_POSTA_INVIATE As String
    ''' <summary>
    ''' Nothing until assigned. File.Exists returns False for it until then.
    ''' </summary>
    Public NOMEFILE_ACCOUNT1 As String
    Public NOMEFILE_ACCOUNT2 As String
    Public NOMEFILE_ACCOUNTWL As String
    Public NOMEFILE_ACCOUNTWL_TMP As String
    Public NOMEFILE_EMAILS_TMP As String
    Public NOMEFILE_EMAIL_SETTINGS As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public CARTELLA_RUBRICA As String
    Public NOMEFILE_RUBRICA As String
    Public NOMEFILE_SEGNALIBRI As String
    Public NOMEFILE_APPUNTAMENTI As String
    Public NOMEFILE_RECORDS_TESSERE_BRAILLE As String
    Public NOMEFILE_SPEECH_SETTINGS As String
    Public NOMEFILE_BRAILLE_SETTINGS As String
    Public NOMEFILE_KEYBOARD_SETTINGS As String
    Public NOMEFILE_NOME_UTENTE As String
    Public NOMEFILE_FOLDER_SETTINGS As String
    ''' <summary>
    ''' Four separate folder Strings, each Nothing until assigned.
    ''' </summary>
    Public gsCartellaDocumenti As String
    Public gsCartellaMusica As String
    Public gsCartellaImmagini As String
    Public gsCartellaAudioLibri As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_MEDIA_PLAYER_SETTINGS As String
    Public NOMEFILE_SCANNER_SETTINGS As String
    Public NOMEFILE_BLACK_PRINT_SETTINGS As String
    Public NOMEFILE_BRAILLE_PRINT_SETTINGS As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_ACCOUNT_FELTRE As String
    Public NOMEFILE_ACCOUNT_UIC As String
    Public NOMEFILE_ACCOUNT_TELEBOOK As String
    Public NOMEFILE_ACCOUNT_SALOTTOPERTUTTI As String
    Public NOMEFILE_BIBLIOTECA As String
    Public FILEXML_AUDIOLIBRI_UIC As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public CARTELLA_GAZZETTINO As String
    Public NOMEFILE_PRIMO_ACCESSO_GAZZETTINO As String
    Public CARTELLA_MESSAGGERO As String
    Public NOMEFILE_PRIMO_ACCESSO_MESSAGGERO As String
    Public CARTELLA_MATTINO As String
    Public NOMEFILE_PRIMO_ACCESSO_MATTINO As String
    Public CARTELLA_CORRIERE_ADRIATICO As String
    Public NOMEFILE_PRIMO_ACCESSO_CORRIERE_ADRIATICO As String
    Public CARTELLA_NUOVO_QUOTIDIANO_DI_PUGLIA As String
    Public NOMEFILE_PRIMO_ACCESSO_NUOVO_QUOTIDIANO_DI_PUGLIA As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public CARTELLA_LASTAMPA As String
    Public CARTELLA_RIVISTE_TORVEVO As String
    Public NOMEFILE_PRIMO_ACCESSO_LASTAMPA As String

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public CARTELLA_ADIGE As String
    Public NOMEFILE_PRIMO_ACCESSO_LADIGE As String
    ''' <summary>
    ''' False until assigned, so any check on it reads as off before then.
    ''' </summary>
    Public bAbilitatoLetturaAdige As Boolean


    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_PRIMO_ACCESSO_TRECCANI As String
    Public NOMEFILE_PRIMO_ACCESSO_CALCOLOPERCORSO As String
    Public NOMEFILE_WL_USERS_LOCALE As String
    ''' <summary>
    ''' No As clause, so it is Object and starts as Nothing.
    ''' </summary>
    Public NOMEFILE_WL_USERS_BIN_FTP
    ''' <summary>
    ''' False until assigned, so any check on it reads as off before then.
    ''' </summary>
    Public bAbilitatoServiziWinlucy As Boolean
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_PRIMO_ACCESSO_LABIBBIA As String
    Public NOMEFILE_PRIMO_ACCESSO_INTERNET As String
    Public NOMEFILE_PRIMO_ACCESSO_BRISCOLA As String
    Public NOMEFILE_PRIMO_ACCESSO_LABIRINTO As String
    Public NOMEFILE_PRIMO_ACCESSO_YOUTUBE As String
    Public NOMEFILE_PRIMO_ACCESSO_ACCOUNT_WL As String
    Public NOMEFILE_ALMANAC_SETTINGS As String
    Public NOMEFILE_OTHER_SETTINGS As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_WINLUCY_SETTINGS_XML As String
    Public NOMEFILE_NOME_LICENZA As String
    Public NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO As String
    ''' <summary>
    ''' A separate name from the _TMP file on the next line. Nothing here links the two.
    ''' </summary>
    Public NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO_XML As String
    Public NOMEFILE_DATI_PERSONA_RICHIEDENTE_UN_SERVIZIO_XML_TMP As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOME_FILE_DB_OBVEZA As String
    Public NOME_FILE_DAT_SALUTE As String
    Public NOME_FILE_DAT_RICETTE As String
    Public NOME_FILE_DAT_DIZIONARIO As String
    Public NOME_FILE_DAT_ECONOMIA_DOMESTICA As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_NOME_WL_LOG As String
    Public NOMEFILE_PAGINAWEB_YOUTUBE As String
    Public NOMEFILE_PREFERITI_YOUTUBE As String
    Public NOMEFILE_PREFERITI_TELEVIDEO As String
    Public NOMEFILE_PREFERITI_BROWSER_LIBERO As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public NOMEFILE_PREFERITI_DESTINATARI_EMAIL As String
    ''' <summary>
    ''' Nothing until assigned. Growing it one item at a time with ReDim Preserve copies every
    ''' existing item on each call.
    ''' </summary>
    Public sListaPreferitiYoutube() As String
    Public sListaPreferitiTelevideo() As String
    Public sListaPreferitiBrowserLibero() As String
    ''' <summary>
    ''' Nothing until created. ArrayList stores Object, so items need a cast when read back, and
    ''' duplicates are accepted.
    ''' </summary>
    Public ListaEmailDestinatari As System.Collections.ArrayList
    ''' <summary>
    ''' Nothing until assigned, and separate from ListaEmailDestinatari above.
    ''' </summary>
    Public NOME_FILE_ELENCO_DESTINATARI As String
#Region "Funzioni API per controllo modem internet"
    ''' <summary>
    ''' Private, so only code in this module can call it. It returns True when Windows reports a
    ''' configured connection and puts the connection kind in lpSFlags. dwReserved must be 0. True
    ''' does not prove that a remote host can be reached.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpSFlags As Integer, ByVal dwReserved As Integer) As Boolean

#End Region

#Region "Funzioni API per windows"
    ''' <summary>
    ''' Moves the pointer or presses buttons through user32. dx and dy are relative steps unless
    ''' dwFlags includes the absolute flag. In that case they are not pixels but points on a 0 to
    ''' 65535 scale across the primary screen. For example, pixel 960 on a 1920-wide screen is 960 *
    ''' 65535 / 1920 = 32767.
    ''' </summary>
    Public Declare Sub mouse_event Lib "user32" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)

    ''' <summary>
    ''' Locks or unlocks SetForegroundWindow for other processes; LSFW_UNLOCK unlocks it.
    ''' </summary>
    Public Declare Function LockSetForegroundWindow Lib "user32" (ByVal uLockCode As Integer) As Boolean
    ''' <summary>
    ''' In the user32 lock codes, 1 locks and 2 unlocks.
    ''' </summary>
    Public Const LSFW_UNLOCK As Integer = 2

    ''' <summary>
    ''' Kinds of spoken strings; the value is SayString's typeSpeech (1 = asynchronous).
    ''' </summary>
    Public Enum TipoStringa
        ''' <summary>
        ''' An enum variable starts at 0, which is not a declared member here. A TipoStringa that
        ''' has never been assigned is therefore not StringaStatoAttivita.
        ''' </summary>
        StringaStatoAttivita = 1
    End Enum

#End Region
End Module
