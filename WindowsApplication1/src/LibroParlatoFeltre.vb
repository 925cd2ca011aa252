Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports WindowsApplication1.Winlucy.GUI
Imports WindowsApplication1.Winlucy.Dialogs

Public Class LibroParlatoFeltre
    Inherits WinlucyForm
    ''' <summary>
    ''' Name of the book last chosen in the search results. It is reset to empty before each new
    ''' result list, and after ReplaceWrongCharsOnFileName it becomes the base of the local zip file
    ''' name, with ".zip" appended just before the download.
    ''' </summary>
    Private sLibro As String = ""
    ''' <summary>
    ''' Set only by FormClosing. Shown and GestisciLibroParlatoFeltre both return at once when it is
    ''' True, so a form that has started closing never begins a new session.
    ''' </summary>
    Private bStoUscendo As Boolean = False
    ''' <summary>
    ''' Used only by the Shown handler, which maximizes the form through it when the global
    ''' bFullScreen flag is set.
    ''' </summary>
    Private statoForm As FormState = New FormState

    ''' <summary>
    ''' Session token from the last login whose reply status was ok. It is sent with every search
    ''' together with the email and password, and stays empty until such a login happens.
    ''' </summary>
    Private sToken As String = ""
    ''' <summary>
    ''' Account email used by RichiestaLogin and RichiestaSearch. It is filled either from the saved
    ''' account file by LoadAccountSettingsFeltre or from what the user typed, and only after that
    ''' input has been saved locally.
    ''' </summary>
    Private sEmailAccountFeltre As String = ""
    Private sPasswordAccountFeltre As String = ""

    ''' <summary>
    ''' These three captions are compared as literal strings in
    ''' NewRequestDatiPersonaLibroParlatoFeltre, to pick the extra questions and to map the type to
    ''' the letters s, g or e. Changing any text here silently breaks those branches unless every
    ''' comparison is changed too.
    ''' </summary>
    Private TIPOLOGIA_REGISTRAZIONE As String() = {"Singola persona maggiorenne", "Genitore o tutore minore", "Ente"}
    ''' <summary>
    ''' Courtesy titles offered in the prefix menu. The chosen text is stored and sent to the
    ''' service exactly as written here, with no conversion to a code.
    ''' </summary>
    Private Prefissi As String() = {"Avv", "Dott", "Dott.ssa", "Geom", "Ing", "Prof", "Prof.ssa", "Rag", "Rev", "Sig", "Sig.ra", "Spett.le", "Suor"}
    ''' <summary>
    ''' Role choices shown only when the registration type is the parent or guardian caption. The
    ''' chosen text itself, not a code, is sent as the in_qualita_di value.
    ''' </summary>
    Private GENITORE_MINORE_IN_QUALITA_DI_REGISTRAZIONE As String() = {"Genitore", "Tutore", "Esercente la patria potestà"}
    ''' <summary>
    ''' Role choices shown only for the organisation registration type. As with the parent list, the
    ''' chosen caption is sent unchanged as in_qualita_di.
    ''' </summary>
    Private ENTE_IN_QUALITA_DI_REGISTRAZIONE As String() = {"Legale rappresentante", "Direttore", "Presidente", "Altro"}

    ''' <summary>
    ''' Declared WithEvents so timerTicks handles its Elapsed event. It is created in Load with a
    ''' 1000 ms interval and is started and stopped only by NavigateToUrl_AndReturnResultingString
    ''' while it waits for a page.
    ''' </summary>
    Private WithEvents wbLoadingTimer As System.Timers.Timer
    ''' <summary>
    ''' Number of timer ticks since the current navigation began. The wait loop stops the browser
    ''' once this exceeds 59, that is on the sixtieth tick, about one minute after the navigation
    ''' starts.
    ''' </summary>
    Private elapsedSeconds As Integer = 0
    ''' <summary>
    ''' Set True by DocumentCompleted when the top-level page finishes loading, and reset to False
    ''' before each navigation.
    ''' </summary>
    Private caricamentoCompletato As Boolean = False

    ''' <summary>
    ''' Province names are offered through Enum.GetNames, and after the final confirmation the
    ''' chosen name is parsed back to its number, which is what gets sent. GetNames orders names by
    ''' value, not by the order written here, so the menu runs Agrigento (1), Alessandria (2),
    ''' Ancona (3), Aosta (4), Ascoli_Piceno (5), L_Aquila (6), Arezzo (7) and so on. Underscores
    ''' and joined words show in the menu exactly as written.
    ''' </summary>
    Private Enum PROVINCIA_REGISTRAZIONE
        Agrigento = 1 : Alessandria = 2 : Ancona = 3 : Aosta = 4 : Arezzo = 7 : Ascoli_Piceno = 5 : Asti = 8 : Avellino = 9
        Bari = 10 : Belluno = 13 : Benevento = 14 : Bergamo = 11 : Biella = 12 : Bologna = 15 : Bolzano = 16 : Brescia = 17 : Brindisi = 18
        Cagliari = 19 : Caltanissetta = 24 : Campobasso = 20 : CarboniaIglesias = 23 : Caserta = 21 : Catania = 29 : Catanzaro = 30 : Chieti = 22 : Como = 26 : Cosenza = 28 : Cremona = 27 : Crotone = 42 : Cuneo = 25
        Enna = 31
        Ferrara = 32 : Firenze = 34 : Foggia = 33 : Forlì_Cesena = 35 : Frosinone = 36
        Genova = 37 : Gorizia = 38 : Grosseto = 39
        Imperia = 40 : Isernia = 41
        L_Aquila = 6 : LaSpezia = 86 : Latina = 47 : Lecce = 44 : Lecco = 43 : Livorno = 45 : Lodi = 46 : Lucca = 48
        Macerata = 49 : Mantova = 52 : Massa_Carrara = 54 : Matera = 55 : Medio_Campidano = 105 : Messina = 50 : Milano = 51 : Modena = 53 : Monza_Brianza = 108
        Napoli = 56 : Novara = 57 : Nuoro = 58
        Ogliastra = 59 : Olbia_Tempio = 61 : Oristano = 60
        Padova = 64 : Palermo = 62 : Parma = 70 : Pavia = 73 : Perugia = 66 : Pesaro_Urbino = 71 : Pescara = 65 : Piacenza = 63 : Pisa = 67 : Pistoia = 72 : Pordenone = 68 : Potenza = 74 : Prato = 69
        Ragusa = 78 : Ravenna = 75 : Reggio_Calabria = 76 : Reggio_Emilia = 77 : Rieti = 79 : Rimini = 81 : Roma = 80 : Rovigo = 82
        Salerno = 83 : Sassari = 88 : Savona = 89 : Siena = 84 : Siracusa = 87 : Sondrio = 85
        Taranto = 90 : Teramo = 91 : Terni = 95 : Torino = 93 : Trapani = 94 : Trento = 92 : Treviso = 97 : Trieste = 96
        Udine = 98
        Varese = 99 : Venezia = 102 : Verbania = 100 : Vercelli = 101 : Verona = 104 : Vibo_Valentia = 107 : Vicenza = 103 : Viterbo = 106
    End Enum

    ''' <summary>
    ''' No explicit values, so Permanente is 0 and Temporanea is 1. After conversion the choice is
    ''' sent as "0" or "1". RichiestaRegister skips only empty strings, so the "0" of Permanente is
    ''' still sent.
    ''' </summary>
    Private Enum INVALIDITA_TIPOLOGIA_REGISTRAZIONE
        Permanente
        Temporanea
    End Enum

    ''' <summary>
    ''' The numbers are what the service receives. Because the menu is built from Enum.GetNames,
    ''' which sorts by value, Difficoltà_Varie (6) is listed before Maculopatico (7) even though it
    ''' is written after it.
    ''' </summary>
    Private Enum INVALIDITA_TIPO_DISABILITA_REGISTRAZIONE
        Non_Vedente = 1
        Ipovedente = 2
        Dislessico = 3
        Paraplegico = 4
        Anziano = 5
        Maculopatico = 7
        Difficoltà_Varie = 6
    End Enum

    ''' <summary>
    ''' Used only for the language search. The chosen name is parsed to its number, for example
    ''' Italiano becomes "8", and that text is passed to RichiestaSearch as the lingua filter. The
    ''' menu starts at Inglese, the lowest value.
    ''' </summary>
    Private Enum LINGUA_REGISTRAZIONE
        Inglese = 2
        Francese = 3
        Tedesco = 4
        Spagnolo = 5
        Portoghese = 6
        Latino = 7
        Italiano = 8
        Macedone = 9
        Arabo = 10
        Rumeno = 11
        Friulano = 12
    End Enum

    ''' <summary>
    ''' Subjects for the subject search. The menu lists names in value order, Antropologia (1),
    ''' Archeologia (2), Arte (3), Architettura_e_Urbanistica (4) and so on, and the number of the
    ''' chosen name is what RichiestaSearch receives; for example Storia becomes "50".
    ''' </summary>
    Private Enum RICERCA_LIBRI_MATERIA_REGISTRAZIONE
        Antropologia = 1
        Archeologia = 2
        Architettura_e_Urbanistica = 4
        Arte = 3
        Astrofisica = 5
        Astronomia = 6
        Bambini_Leggono_per_Bambini = 55
        Biografia = 7
        Biologia = 8
        CasaEFamiglia = 9
        Chimica = 10
        Cinema = 11
        Cucina = 12
        Diritto = 13
        Economia_e_Finanza = 14
        Editoria_e_Giornalismo = 15
        Elettronica = 16
        Esplorazione_e_Viaggi = 54
        Fantascienza = 17
        Filosofia = 18
        Fisica = 19
        Geografia = 20
        Giallo = 21
        Handicap = 22
        Informatica = 23
        Ingegneria_e_Tecnica = 24
        Letteratura_Popolare = 26
        Letture_In_Dialetto = 59
        Letture_Per_Bambini_6_10 = 25
        Letture_Per_Ragazzi_11_15 = 27
        Lingua_Straniera = 29
        Linguistica = 28
        Magia_ed_Esoterismo = 30
        Matematica = 31
        Medicina = 33
        Medicine_Complementari = 32
        Misteri_Conoscenze_Controverse = 34
        Musica = 35
        Narrativa = 36
        Narrativa_Erotica = 56
        Parapsicologia = 37
        Pedagogia_e_Didattica = 38
        Poesia = 39
        Politica = 40
        Psicologia = 41
        Racconti = 57
        Religione_e_Mitologia_Classica = 42
        Saggistica = 43
        Scienze = 44
        Società = 46
        Sociologia = 45
        Spionaggio = 47
        Spiritualismo_Orientale = 48
        Storia = 50
        Storia_della_Letteratura = 49
        Teatro = 51
        Tempo_libero_e_Sport = 52
        Testi_di_Studio = 58
        Zoologia_ed_Etologia = 53
    End Enum

    ''' <summary>
    ''' One entry of the free audiobook list. GetResults fills it from four consecutive lines of the
    ''' downloaded text in the order author, title, download link, subject, and
    ''' CILPAudioLibriCompare sorts on the first two fields.
    ''' </summary>
    Private Structure RISULTATORICERCAAUDIOLIBRIGRATUITI
        Dim sAutore As String
        Dim sTitolo As String
        Dim sLinkPerDownload As String
        Dim sMateria As String
    End Structure

    ''' <summary>
    ''' Country names for the residence menu. The entry whose lowercase text is "italia" is
    ''' preselected; if that text were missing, idx_italia would stay 0 and the first country would
    ''' be preselected instead. The chosen name itself is sent, not its position.
    ''' </summary>
    Private StatiMondiali As String() = {"Afghanistan", "Albania", "Algeria", "Andorra", "Angola", "Anguilla", "Antigua", "Arabia Saudita", "Argentina", "Armenia", "Aruba", "Australia", "Austria", "Azerbaijan", "Bahamas", "Bahrain", "Bangladesh", "Barbados", "Belgio", "Belize", "Benin", "Bermuda", "Bhutan", "Bielorussia", "Birmania", "Bolivia", "Bonaire", "Bosnia Erzegovina", "Botswana", "Brasile", "Brunei", "Bulgaria", "Burkina Faso", "Burundi", "Cambogia", "Camerun", "Canada", "Canarie", "Capo Verde", "Chad", "Channel Islands", "Cile", "Cina", "Cipro", "Colombia", "Comore", "Congo", "Costa Rica", "Costa d'Avorio", "Croazia", "Cuba", "Curacao", "Danimarca", "Dominica", "Ecuador", "Egitto", "El Salvador", "Emirati Arabi Uniti", "Eritrea", "Estonia", "Etiopia", "Fiji", "Filippine", "Finlandia", "Francia", "Gabon", "Gambia", "Georgia", "Germania", "Ghana", "Giappone", "Gibilterra", "Gibuti", "Giordania", "Grecia", "Groenlandia", "Grenada", "Guadalupa", "Guam", "Guatemala", "Guernsey", "Guinea", "Guinea Bissau", "Guinea Equatoriale", "Guyana", "Guyana Francese", "Haiti", "Honduras", "Hong Kong", "Islanda", "India", "Indonesia", "Iran", "Iraq", "Irlanda", "Isole Cayman", "Isole Cook", "Isole Falkland", "Isole Faroe", "Isole_Malvina", "Isole Marshall", "Isole Solomon", "Isole Turks e Caicos", "Isole Vergini Inglesi", "Isole Vergini Americane", "Israele", "Italia", "Jamaica", "Jersey", "Kazakistan", "Kenya", "Kiribati", "Korea del Sud", "Korea del Nord", "Kuwait", "Kirghisia", "Laos", "Lettonia", "Libano", "Lesotho", "Liberia", "Libia", "Liechtenstein", "Lituania", "Lussemburgo", "Macao", "Macedonia", "Madagascar", "Malawi", "Malesia", "Maldive", "Mali", "Malta", "Martinica", "Mauritania", "Mauritius", "Mayotte", "Messico", "Moldavia", "Monaco", "Mongolia", "Montserrat", "Marocco", "Mozambico", "Namibia", "Nauru", "Nepal", "Nevis", "Nuova Caledonia", "Nuova Zelanda", "Nicaragua", "Niger", "Nigeria", "Niue", "Norvegia", "Olanda", "Oman", "Pakistan", "Panama", "Papua Nuova Giunea", "Paraguay", "Peru", "Polonia", "Portogallo", "Porto Rico", "Qatar", "Regno Unito", "Repubblica Ceca", "Repubblica Centrafricana", "Repubblica Democratica del Congo", "Repubblica Dominicana", "Riunione", "Romania", "Russia", "Ruanda", "Saipan", "Samoa", "Samoa Americane", "São Tomé e Príncipe", "Senegal", "Serbia e Montenegro", "Seychelles", "Sierra Leone", "Singapore", "Siria", "Slovacchia", "Slovenia", "Somalia", "Somaliland", "Sud Africa", "Spagna", "Sri Lanka", "St Croix", "St John", "St Thomas", "St Barthelemy", "St Eustatius", "St Kitts", "St Lucia", "St Maarten", "St Vincent", "Sudan", "Suriname", "Swaziland", "Svezia", "Svizzera", "Stati Uniti d'America", "Tahiti", "Taiwan", "Tagikistan", "Tanzania", "Tailandia", "Timor Est", "Togo", "Tonga", "Trinidad e Tobago", "Tunisia", "Turchia", "Tuvalu", "Togo", "Tuvalu", "Uganda", "Ucraina", "Ungheria", "Uruguay", "Uzbekistan", "Vanuatu", "Venezuela", "Vietnam", "Yemen", "Zambia", "Zimbawe"}
    ''' <summary>
    ''' Region names for the residence menu, including an entry for living abroad. The selected text
    ''' is sent unchanged as residenza_regione.
    ''' </summary>
    Private RegioniDItalia As String() = {"Abruzzo", "Basilicata", "Calabria", "Campania", "Emilia Romagna", "Friuli Venezia Giulia", "Lazio", "Liguria", "Lombardia", "Marche", "Molise", "Piemonte", "Puglia", "Sardegna", "Sicilia", "Toscana", "Trentino Alto Adige", "Umbria", "Valle d'Aosta", "Veneto", "Estero"}

    ''' <summary>
    ''' Request-shaped pair of a function name and login data, nesting credentials the same way the
    ''' login query parameters do. Its property names carry the same leading underscore as the reply
    ''' classes.
    ''' </summary>
    Public Class MyChiamataLogin
        Private m_function As String
        Private m_dataLogin As New MyDataLogin
        Public Property _function() As String
            Get
                Return m_function
            End Get
            Set(ByVal Value As String)
                m_function = Value
            End Set
        End Property
        Public Property _data() As MyDataLogin
            Get
                Return m_dataLogin
            End Get
            Set(ByVal Value As MyDataLogin)
                m_dataLogin = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Single-property wrapper that nests MyCredenziali, mirroring the data, credenziali, email and
    ''' password nesting of the login request and of the request part echoed in the login reply.
    ''' </summary>
    Public Class MyDataLogin
        Private m_credenziali As New MyCredenziali
        Public Property _credenziali() As MyCredenziali
            Get
                Return m_credenziali
            End Get
            Set(ByVal Value As MyCredenziali)
                m_credenziali = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Email and password pair. The leading underscore on each property lets JavaScriptSerializer
    ''' match it once RichiestaLogin has renamed the "email" and "password" keys in the reply.
    ''' </summary>
    Public Class MyCredenziali
        Private m_email As String
        Private m_password As String
        Public Property _email() As String
            Get
                Return m_email
            End Get
            Set(ByVal Value As String)
                m_email = Value
            End Set
        End Property
        Public Property _password() As String
            Get
                Return m_password
            End Get
            Set(ByVal Value As String)
                m_password = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Deserialization target for the login reply. RichiestaLogin renames the status, function,
    ''' request, data and error keys to these underscore names first. GestisciLibroParlatoFeltre
    ''' accepts the login only when _status equals "ok" ignoring case, and then reads the token from
    ''' _data._token.
    ''' </summary>
    Public Class MyRispostaLogin
        Private m_status As String
        Private m_function As String
        Private m_dataLogin As New MyDataLogin
        Private m_data As New MyData
        Private m_error As String
        Public Property _status() As String
            Get
                Return m_status
            End Get
            Set(ByVal Value As String)
                m_status = Value
            End Set
        End Property
        Public Property _function() As String
            Get
                Return m_function
            End Get
            Set(ByVal Value As String)
                m_function = Value
            End Set
        End Property
        Public Property _request() As MyDataLogin
            Get
                Return m_dataLogin
            End Get
            Set(ByVal Value As MyDataLogin)
                m_dataLogin = Value
            End Set
        End Property
        Public Property _data() As MyData
            Get
                Return m_data
            End Get
            Set(ByVal Value As MyData)
                m_data = Value
            End Set
        End Property
        Public Property _error() As String
            Get
                Return m_error
            End Get
            Set(ByVal Value As String)
                m_error = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the token found in the data object of a successful login reply, which becomes sToken.
    ''' </summary>
    Public Class MyData
        Private m_token As String
        Public Property _token() As String
            Get
                Return m_token
            End Get
            Set(ByVal Value As String)
                m_token = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Deserialization target for the search reply. _data receives one MyBookResult per book found;
    ''' an empty list sends the user back to the search-type menu with the no-book message.
    ''' </summary>
    Public Class MyRispostaSearch
        Private m_status As String
        Private m_function As String
        Private m_dataLogin As New MyDataLoginWithToken
        Private m_data As New List(Of MyBookResult)
        Private m_error As String
        Public Property _status() As String
            Get
                Return m_status
            End Get
            Set(ByVal Value As String)
                m_status = Value
            End Set
        End Property
        Public Property _function() As String
            Get
                Return m_function
            End Get
            Set(ByVal Value As String)
                m_function = Value
            End Set
        End Property
        Public Property _request() As MyDataLoginWithToken
            Get
                Return m_dataLogin
            End Get
            Set(ByVal Value As MyDataLoginWithToken)
                m_dataLogin = Value
            End Set
        End Property
        Public Property _data() As List(Of MyBookResult)
            Get
                Return m_data
            End Get
            Set(ByVal Value As List(Of MyBookResult))
                m_data = Value
            End Set
        End Property
        Public Property _error() As String
            Get
                Return m_error
            End Get
            Set(ByVal Value As String)
                m_error = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Wrapper for credentials that include a token, matching the request part echoed in search and
    ''' password-change replies.
    ''' </summary>
    Public Class MyDataLoginWithToken
        Private m_credenziali As New MyCredenzialiWithToken
        Public Property _credenziali() As MyCredenzialiWithToken
            Get
                Return m_credenziali
            End Get
            Set(ByVal Value As MyCredenzialiWithToken)
                m_credenziali = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The same fields as MyCredenziali plus _token, matching the three credentials parameters that
    ''' RichiestaSearch and RichiestaCambioPassword send.
    ''' </summary>
    Public Class MyCredenzialiWithToken
        Private m_email As String
        Private m_password As String
        Private m_token As String
        Public Property _email() As String
            Get
                Return m_email
            End Get
            Set(ByVal Value As String)
                m_email = Value
            End Set
        End Property
        Public Property _password() As String
            Get
                Return m_password
            End Get
            Set(ByVal Value As String)
                m_password = Value
            End Set
        End Property
        Public Property _token() As String
            Get
                Return m_token
            End Get
            Set(ByVal Value As String)
                m_token = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One book from a search reply, every field a string. _dimensione holds a size in megabytes
    ''' that GestisciLibroParlatoFeltre parses with the invariant culture into a byte count for the
    ''' downloader, and _link is the address downloaded to a local zip file.
    ''' </summary>
    Public Class MyBookResult
        Private m_titolo As String
        Private m_sottotitolo As String
        Private m_autore As String
        Private m_materia As String
        Private m_lingua As String
        Private m_link As String
        Private m_descrizione As String
        Private m_dimensione As String
        Public Property _titolo() As String
            Get
                Return m_titolo
            End Get
            Set(ByVal Value As String)
                m_titolo = Value
            End Set
        End Property
        Public Property _sottotitolo() As String
            Get
                Return m_sottotitolo
            End Get
            Set(ByVal Value As String)
                m_sottotitolo = Value
            End Set
        End Property
        Public Property _autore() As String
            Get
                Return m_autore
            End Get
            Set(ByVal Value As String)
                m_autore = Value
            End Set
        End Property
        Public Property _materia() As String
            Get
                Return m_materia
            End Get
            Set(ByVal Value As String)
                m_materia = Value
            End Set
        End Property
        Public Property _lingua() As String
            Get
                Return m_lingua
            End Get
            Set(ByVal Value As String)
                m_lingua = Value
            End Set
        End Property
        Public Property _link() As String
            Get
                Return m_link
            End Get
            Set(ByVal Value As String)
                m_link = Value
            End Set
        End Property
        Public Property _descrizione() As String
            Get
                Return m_descrizione
            End Get
            Set(ByVal Value As String)
                m_descrizione = Value
            End Set
        End Property
        Public Property _dimensione() As String
            Get
                Return m_dimensione
            End Get
            Set(ByVal Value As String)
                m_dimensione = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Deserialization target for the password-change reply: status, function, error and the echoed
    ''' request only, with no data part.
    ''' </summary>
    Public Class MyRispostaCambioPassword
        Private m_status As String
        Private m_function As String
        Private m_dataLogin As New MyDataLoginWithToken
        Private m_error As String
        Public Property _status() As String
            Get
                Return m_status
            End Get
            Set(ByVal Value As String)
                m_status = Value
            End Set
        End Property
        Public Property _function() As String
            Get
                Return m_function
            End Get
            Set(ByVal Value As String)
                m_function = Value
            End Set
        End Property
        Public Property _request() As MyDataLoginWithToken
            Get
                Return m_dataLogin
            End Get
            Set(ByVal Value As MyDataLoginWithToken)
                m_dataLogin = Value
            End Set
        End Property
        Public Property _error() As String
            Get
                Return m_error
            End Get
            Set(ByVal Value As String)
                m_error = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Deserialization target for the registration reply. GestisciLibroParlatoFeltre checks only
    ''' _status against "ok", ignoring case, and shows _error when it differs.
    ''' </summary>
    Public Class MyRispostaRegister
        Private m_status As String
        Private m_function As String
        Private m_dataLogin As New MyDataRegister
        Private m_error As String
        Public Property _status() As String
            Get
                Return m_status
            End Get
            Set(ByVal Value As String)
                m_status = Value
            End Set
        End Property
        Public Property _function() As String
            Get
                Return m_function
            End Get
            Set(ByVal Value As String)
                m_function = Value
            End Set
        End Property
        Public Property _request() As MyDataRegister
            Get
                Return m_dataLogin
            End Get
            Set(ByVal Value As MyDataRegister)
                m_dataLogin = Value
            End Set
        End Property
        Public Property _error() As String
            Get
                Return m_error
            End Get
            Set(ByVal Value As String)
                m_error = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Mirror of every registration field as it may appear in the request part of the reply.
    ''' RichiestaRegister renames each matching JSON key to its underscore form so these properties
    ''' can be filled.
    ''' </summary>
    Public Class MyDataRegister
        Private m_tipologia As String
        Private m_prefisso As String
        Private m_nome As String
        Private m_cognome As String
        Private m_email As String
        Private m_conferma_email As String
        Private m_password As String
        Private m_conferma_password As String
        Private m_codice_fiscale As String
        Private m_nascita_luogo As String
        Private m_nascita_provincia As String
        Private m_nascita_giorno As String
        Private m_nascita_mese As String
        Private m_nascita_anno As String
        Private m_residenza_indirizzo As String
        Private m_residenza_citta As String
        Private m_residenza_provincia As String
        Private m_residenza_regione As String
        Private m_residenza_stato As String
        Private m_residenza_cap As String
        Private m_telefono As String
        Private m_telefono_ufficio As String
        Private m_cellulare As String
        Private m_invalidita_tipo_disabilita As String
        Private m_invalidita_dettagli As String
        Private m_invalidita_tipo As String
        Private m_in_qualita_di As String
        Private m_ente As String
        Private m_nome_minore As String
        Private m_cognome_minore As String
        Private m_nascita_minore_giorno As String
        Private m_nascita_minore_mese As String
        Private m_nascita_minore_anno As String
        Private m_nascita_luogo_minore As String
        Private m_nascita_provincia_minore As String
        Private m_residenza_indirizzo_minore As String
        Private m_residenza_citta_minore As String
        Private m_residenza_provincia_minore As String
        Private m_residenza_cap_minore As String

        Public Property _tipologia() As String
            Get
                Return m_tipologia
            End Get
            Set(ByVal Value As String)
                m_tipologia = Value
            End Set
        End Property

        Public Property _prefisso() As String
            Get
                Return m_prefisso
            End Get
            Set(ByVal Value As String)
                m_prefisso = Value
            End Set
        End Property
        Public Property _nome() As String
            Get
                Return m_nome
            End Get
            Set(ByVal Value As String)
                m_nome = Value
            End Set
        End Property
        Public Property _cognome() As String
            Get
                Return m_cognome
            End Get
            Set(ByVal Value As String)
                m_cognome = Value
            End Set
        End Property
        Public Property _email() As String
            Get
                Return m_email
            End Get
            Set(ByVal Value As String)
                m_email = Value
            End Set
        End Property
        Public Property _conferma_email() As String
            Get
                Return m_conferma_email
            End Get
            Set(ByVal Value As String)
                m_conferma_email = Value
            End Set
        End Property
        Public Property _password() As String
            Get
                Return m_password
            End Get
            Set(ByVal Value As String)
                m_password = Value
            End Set
        End Property
        Public Property _conferma_password() As String
            Get
                Return m_conferma_password
            End Get
            Set(ByVal Value As String)
                m_conferma_password = Value
            End Set
        End Property
        Public Property _codice_fiscale() As String
            Get
                Return m_codice_fiscale
            End Get
            Set(ByVal Value As String)
                m_codice_fiscale = Value
            End Set
        End Property
        Public Property _nascita_luogo() As String
            Get
                Return m_nascita_luogo
            End Get
            Set(ByVal Value As String)
                m_nascita_luogo = Value
            End Set
        End Property
        Public Property _nascita_provincia() As String
            Get
                Return m_nascita_provincia
            End Get
            Set(ByVal Value As String)
                m_nascita_provincia = Value
            End Set
        End Property
        Public Property _nascita_giorno() As String
            Get
                Return m_nascita_giorno
            End Get
            Set(ByVal Value As String)
                m_nascita_giorno = Value
            End Set
        End Property
        Public Property _nascita_mese() As String
            Get
                Return m_nascita_mese
            End Get
            Set(ByVal Value As String)
                m_nascita_mese = Value
            End Set
        End Property
        Public Property _nascita_anno() As String
            Get
                Return m_nascita_anno
            End Get
            Set(ByVal Value As String)
                m_nascita_anno = Value
            End Set
        End Property
        Public Property _residenza_indirizzo() As String
            Get
                Return m_residenza_indirizzo
            End Get
            Set(ByVal Value As String)
                m_residenza_indirizzo = Value
            End Set
        End Property
        Public Property _residenza_citta() As String
            Get
                Return m_residenza_citta
            End Get
            Set(ByVal Value As String)
                m_residenza_citta = Value
            End Set
        End Property
        Public Property _residenza_provincia() As String
            Get
                Return m_residenza_provincia
            End Get
            Set(ByVal Value As String)
                m_residenza_provincia = Value
            End Set
        End Property

        Public Property _residenza_regione() As String
            Get
                Return m_residenza_regione
            End Get
            Set(ByVal Value As String)
                m_residenza_regione = Value
            End Set
        End Property
        Public Property _residenza_stato() As String
            Get
                Return m_residenza_stato
            End Get
            Set(ByVal Value As String)
                m_residenza_stato = Value
            End Set
        End Property
        Public Property _residenza_cap() As String
            Get
                Return m_residenza_cap
            End Get
            Set(ByVal Value As String)
                m_residenza_cap = Value
            End Set
        End Property
        Public Property _telefono() As String
            Get
                Return m_telefono
            End Get
            Set(ByVal Value As String)
                m_telefono = Value
            End Set
        End Property
        Public Property _telefono_ufficio() As String
            Get
                Return m_telefono_ufficio
            End Get
            Set(ByVal Value As String)
                m_telefono_ufficio = Value
            End Set
        End Property
        Public Property _cellulare() As String
            Get
                Return m_cellulare
            End Get
            Set(ByVal Value As String)
                m_cellulare = Value
            End Set
        End Property
        Public Property _invalidita_tipo_disabilita() As String
            Get
                Return m_invalidita_tipo_disabilita
            End Get
            Set(ByVal Value As String)
                m_invalidita_tipo_disabilita = Value
            End Set
        End Property
        Public Property _invalidita_dettagli() As String
            Get
                Return m_invalidita_dettagli
            End Get
            Set(ByVal Value As String)
                m_invalidita_dettagli = Value
            End Set
        End Property
        Public Property _invalidita_tipo() As String
            Get
                Return m_invalidita_tipo
            End Get
            Set(ByVal Value As String)
                m_invalidita_tipo = Value
            End Set
        End Property

        Public Property _in_qualita_di() As String
            Get
                Return m_in_qualita_di
            End Get
            Set(ByVal Value As String)
                m_in_qualita_di = Value
            End Set
        End Property

        Public Property _ente() As String
            Get
                Return m_ente
            End Get
            Set(ByVal Value As String)
                m_ente = Value
            End Set
        End Property

        Public Property _nome_minore() As String
            Get
                Return m_nome_minore
            End Get
            Set(ByVal Value As String)
                m_nome_minore = Value
            End Set
        End Property
        Public Property _cognome_minore() As String
            Get
                Return m_cognome_minore
            End Get
            Set(ByVal Value As String)
                m_cognome_minore = Value
            End Set
        End Property

        Public Property _nascita_minore_giorno() As String
            Get
                Return m_nascita_minore_giorno
            End Get
            Set(ByVal Value As String)
                m_nascita_minore_giorno = Value
            End Set
        End Property
        Public Property _nascita_minore_mese() As String
            Get
                Return m_nascita_minore_mese
            End Get
            Set(ByVal Value As String)
                m_nascita_minore_mese = Value
            End Set
        End Property
        Public Property _nascita_minore_anno() As String
            Get
                Return m_nascita_minore_anno
            End Get
            Set(ByVal Value As String)
                m_nascita_minore_anno = Value
            End Set
        End Property
        Public Property _nascita_luogo_minore() As String
            Get
                Return m_nascita_luogo_minore
            End Get
            Set(ByVal Value As String)
                m_nascita_luogo_minore = Value
            End Set
        End Property
        Public Property _nascita_provincia_minore() As String
            Get
                Return m_nascita_provincia_minore
            End Get
            Set(ByVal Value As String)
                m_nascita_provincia_minore = Value
            End Set
        End Property
        Public Property _residenza_indirizzo_minore() As String
            Get
                Return m_residenza_indirizzo_minore
            End Get
            Set(ByVal Value As String)
                m_residenza_indirizzo_minore = Value
            End Set
        End Property
        Public Property _residenza_citta_minore() As String
            Get
                Return m_residenza_citta_minore
            End Get
            Set(ByVal Value As String)
                m_residenza_citta_minore = Value
            End Set
        End Property
        Public Property _residenza_provincia_minore() As String
            Get
                Return m_residenza_provincia_minore
            End Get
            Set(ByVal Value As String)
                m_residenza_provincia_minore = Value
            End Set
        End Property
        Public Property _residenza_cap_minore() As String
            Get
                Return m_residenza_cap_minore
            End Get
            Set(ByVal Value As String)
                m_residenza_cap_minore = Value
            End Set
        End Property
    End Class

    ' Compare Class
    Public Class CILPAudioLibriCompare
        Implements IComparer

        ''' <summary>
        ''' Orders two RISULTATORICERCAAUDIOLIBRIGRATUITI values by author ignoring case, and by
        ''' title ignoring case when the authors tie. For example, author "abc" with title "Zeta"
        ''' and author "ABC" with title "alfa" tie on author, so "alfa" decides and that entry sorts
        ''' first. If either argument is Nothing the result is 0, so the pair counts as equal.
        ''' </summary>
        Public Function Compare(ByVal xApp As Object, ByVal yApp As Object) As Integer Implements System.Collections.IComparer.Compare
            Compare = 0
            If xApp IsNot Nothing Then
                Dim dataX As RISULTATORICERCAAUDIOLIBRIGRATUITI = CType(xApp, RISULTATORICERCAAUDIOLIBRIGRATUITI)
                Dim autoreX As String = dataX.sAutore
                If yApp IsNot Nothing Then
                    Dim dataY As RISULTATORICERCAAUDIOLIBRIGRATUITI = CType(yApp, RISULTATORICERCAAUDIOLIBRIGRATUITI)
                    Dim autoreY As String = dataY.sAutore
                    Dim ris As Integer
                    ' The True argument makes String.Compare ignore case, so authors differing
                    ' only in letter case fall through to the title comparison.
                    ris = String.Compare(autoreX, autoreY, True)
                    If ris = 0 Then     ' Se sono uguali, li ordino per titolo
                        Dim titoloX As String = dataX.sTitolo
                        Dim titoloY As String = dataY.sTitolo
                        Return String.Compare(titoloX, titoloY, True)
                    Else
                        Return ris
                    End If
                End If
            End If
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Everything NewRequestDatiPersonaLibroParlatoFeltre collects and RichiestaRegister sends. All
    ''' fields are strings: dates hold the text of integers, so an unasked minor date becomes "0".
    ''' Provinces and disability codes hold enum numbers as text, and sTipologia holds a single
    ''' letter. Fields that do not apply to the chosen type stay empty, so RichiestaRegister leaves
    ''' them out.
    ''' </summary>
    Public Structure DATI_PERSONA_RICHIEDENTE_SERVIZIO_FELTRE
        Public sTipologia As String
        Public sPrefisso As String
        Public sNome As String
        Public sCognome As String
        Public sEmail As String
        Public sPassword As String
        Public sCodiceFiscale As String
        Public sComuneNascita As String
        Public sProvinciaNascita As String
        Public sGiornoNascita As String
        Public sMeseNascita As String
        Public sAnnoNascita As String
        Public sIndirizzoResidenza As String
        Public sComuneResidenza As String
        Public sProvinciaResidenza As String
        Public sRegioneResidenza As String
        Public sStatoResidenza As String
        Public sCapResidenza As String
        Public sTelefono As String
        Public sTelefonoUfficio As String
        Public sCellulare As String
        Public sInvaliditaTipoDisabilita As String
        Public sInvaliditaDettagli As String
        Public sInvaliditaTipo As String
        Public sInQualitaDi As String
        Public sEnte As String
        Public sNomeMinore As String
        Public sCognomeMinore As String
        Public sGiornoNascitaMinore As String
        Public sMeseNascitaMinore As String
        Public sAnnoNascitaMinore As String
        Public sComuneNascitaMinore As String
        Public sProvinciaNascitaMinore As String
        Public sIndirizzoResidenzaMinore As String
        Public sComuneResidenzaMinore As String
        Public sProvinciaResidenzaMinore As String
        Public sCapResidenzaMinore As String
    End Structure

    ''' <summary>
    ''' Creates the timeout timer with a one-second interval, so each Elapsed adds one to
    ''' elapsedSeconds. Then applies the global text and background colours and the global character
    ''' size to the form and its status text box.
    ''' </summary>
    Private Sub LibroParlato_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        wbLoadingTimer = New System.Timers.Timer
        wbLoadingTimer.Interval = 1000
        elapsedSeconds = 0
        Me.ForeColor = giColoreTesto
        BackColor = giColoreSfondo
        MessaggioTesto.ForeColor = giColoreTesto
        MessaggioTesto.BackColor = giColoreSfondo
        MessaggioTesto.Font = New Font("Lucida console", giCharSize, FontStyle.Regular)
        MessaggioTesto.RightMargin = giAvailableWndWidth
    End Sub

    ''' <summary>
    ''' Certificate validation callback shaped for ServicePointManager. Despite its name, it returns
    ''' True only when SslPolicyErrors is None, so any certificate with a name, chain or
    ''' availability problem is rejected.
    ''' </summary>
    Public Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ' Richiede inserimento dati persona richiedente servizio e ritorna true se valori inseriti correttamente
    Public Function NewRequestDatiPersonaLibroParlatoFeltre(ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO_FELTRE) As Boolean
        ' Asks for every registration field in a fixed order, one modal dialog at a time, then
        ' shows the privacy text, a summary and a final question. Each step loops until its value
        ' is acceptable. Cancelling any step asks whether to abandon, and Yes returns False at
        ' once without writing to p. Only after the final Yes are captions and enum names
        ' converted to the codes the service expects and copied into p. SN serves every abandon
        ' and confirmation question in the method.
        Dim SN As New SiNo
        Dim messaggio As New Messaggio

        'Seleziona tipologia registrazione
        Dim tipologia As String
        ' Menu dialog used for each list choice. sLabel is the caption, stringhe the items, escape
        ' reports cancellation, sResult and iResult give the chosen text and position, and
        ' iElemToSelect sets the initial highlight.
        Dim selS As New SelezionaStringaInLista
        selS.sLabel = "Seleziona tipologia"
        Dim iSize As Integer = 0
        Dim sTmp As String = ""
        For Each sTmp In TIPOLOGIA_REGISTRAZIONE
            ' ReDim Preserve grows the item array by one slot per entry, copying the source list
            ' into the dialog in order; the same pattern fills every menu in this class.
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next
        ' index is -1 on first display, and every way out of this loop leaves through Exit While
        ' before index is updated, so iElemToSelect is never set here. Preselection only takes
        ' effect where index starts at a real position, as in the country menu.
        Dim index As Integer = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            ' Escape does not cancel by itself. It asks for confirmation, only Yes abandons the
            ' whole registration, and any other answer shows the same menu again.
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare
                SN.escape = False
                SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                Exit While
            End If
        End While
        ' tipologia keeps the full caption until confirmation, because every type-specific
        ' question below compares against the caption text; it becomes a single letter only at the
        ' end.
        tipologia = selS.sResult : index = selS.iResult

        'Seleziona prefisso
        Dim prefisso As String
        selS = New SelezionaStringaInLista
        selS.sLabel = "Seleziona prefisso"
        iSize = 0
        For Each sTmp In Prefissi
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next
        index = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare
                SN.escape = False
                SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                Exit While
            End If
        End While
        prefisso = selS.sResult : index = selS.iResult

        'Nome
        Dim nome As String = p.sNome
        ' nome starts from p.sNome, so a caller can pass known data to prefill it. Each pass
        ' builds a new prompt holding the last typed text, so after a rejection the user edits
        ' rather than retypes. An empty value after OK shows the required-field message and asks
        ' again.
        While (True)
            Dim wnds As New WinlucyRichiediStringa(gsMsg_Nome, nome)
            wnds.Text = gsMsg_Nome : wnds.ShowDialog() : nome = wnds.Value
            ' Cancel is checked after nome has already taken the dialog's value, so if the user
            ' declines to abandon, the reopened prompt shows what was typed.
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            ElseIf nome <> "" Then
                Exit While
            Else
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Cognome
        Dim cognome As String = p.sCognome
        ' Same required-field loop as the first name, prefilled from p.sCognome.
        While (True)
            Dim wnds As New WinlucyRichiediStringa(gsMsg_Cognome, cognome)
            wnds.Text = gsMsg_Cognome : wnds.ShowDialog() : cognome = wnds.Value
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            ElseIf cognome <> "" Then
                Exit While
            Else
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Email
        Dim email As String = ""
        ' Unlike the names, the email is not prefilled from p. The outer loop ends only when a
        ' valid address has been entered twice and both entries match exactly.
        While (True)
            Dim wnds As New WinlucyRichiediStringa(gsMsg_InserisciEmail, email, WinlucyRichiediStringa.InputType.Email)
            wnds.Text = gsMsg_InserisciEmail : wnds.ShowDialog()
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                email = wnds.Value
                If email = "" Then
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                Else
                    ' A failed EmailValidation shows the rejected address inside the message and
                    ' returns to the first email prompt, prefilled with it.
                    If EmailValidation(email) = False Then
                        messaggio.sLabel = gsMsg_EmailSpazio & email & gsMsg_SpazioNonValida : messaggio.ShowDialog()
                    Else
                        'Richiedo nuovamente l'immissione a video per evitare errori di battitura
                        Dim email2 As String = email
                        ' The repeat prompt is prefilled with the first entry, so Enter alone
                        ' confirms it. It must itself be non-empty and pass EmailValidation before
                        ' the two are compared, and a cancel answered with No reopens only this
                        ' repeat prompt.
                        While (True)
                            Dim wnds2 As New WinlucyRichiediStringa(gsMsg_InserisciEmail & " di nuovo", email2, WinlucyRichiediStringa.InputType.Email)
                            wnds2.Text = gsMsg_InserisciEmail & " di nuovo" : wnds2.ShowDialog()
                            If wnds2.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                                If SN.sResult = gsMsg_Si Then
                                    Return False
                                End If
                            Else
                                email2 = wnds2.Value
                                If email2 = "" Then
                                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                                Else
                                    If EmailValidation(email2) = False Then
                                        messaggio.sLabel = gsMsg_EmailSpazio & email2 & gsMsg_SpazioNonValida : messaggio.ShowDialog()
                                    Else
                                        Exit While
                                    End If
                                End If
                            End If
                        End While
                        ' A mismatch shows the message and restarts from the first email prompt,
                        ' which still holds the first entry. Only equal strings, compared
                        ' case-sensitively, leave the email step.
                        If email = email2 Then
                            Exit While
                        Else
                            messaggio.sLabel = "Le 2 email devono coincidere! Premi invio." : messaggio.ShowDialog()
                        End If
                    End If
                End If
            End If
        End While

        'Password
        Dim password As String
        While (True)
            ' Password prompts are never prefilled and use the Password input type. An empty first
            ' entry shows the invalid-password message and asks again.
            Dim wnds As New WinlucyRichiediStringa(gsMsg_InsPwd, "", WinlucyRichiediStringa.InputType.Password)
            wnds.Text = gsMsg_InsPwd : wnds.ShowDialog() : password = wnds.Value
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                If password = "" Then
                    messaggio.sLabel = gsMsg_PwdNonValida : messaggio.ShowDialog()
                Else
                    'Richiedo password nuovamente
                    Dim password2 As String
                    ' The repeat prompt starts empty. Cancelling it and answering No stays in this
                    ' inner loop, so only the repeat is asked again, not the first password.
                    While (True)
                        Dim wnds2 As New WinlucyRichiediStringa(gsMsg_InsPwd & " di nuovo", "", WinlucyRichiediStringa.InputType.Password)
                        wnds2.Text = gsMsg_InsPwd & " di nuovo" : wnds2.ShowDialog()
                        password2 = wnds2.Value
                        If wnds2.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                            If SN.sResult = gsMsg_Si Then
                                Return False
                            End If
                        Else
                            If password2 = "" Then
                                messaggio.sLabel = gsMsg_PwdNonValida : messaggio.ShowDialog()
                            Else
                                Exit While
                            End If
                        End If
                    End While
                    ' Exact, case-sensitive comparison. On mismatch the message is shown and both
                    ' passwords are requested again from scratch, neither prefilled.
                    If password = password2 Then
                        Exit While
                    Else
                        messaggio.sLabel = "Le 2 password devono coincidere! Premi invio." : messaggio.ShowDialog()
                    End If
                End If
            End If
        End While

        'Codice fiscale
        Dim cf As String = ""
        While (True)
            ' Only emptiness is checked in this method; the value is stored exactly as returned by
            ' the CodiceFiscale input prompt.
            Dim wnds As New WinlucyRichiediStringa(gsMsg_CodFisc, cf, WinlucyRichiediStringa.InputType.CodiceFiscale)
            wnds.Text = gsMsg_CodFisc : wnds.ShowDialog() : cf = wnds.Value
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            ElseIf cf <> "" Then
                Exit While
            Else
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Comune di nascita
        Dim comuneNascita As String = ""
        ' Required birth town, using the same edit-and-retry pattern as the names.
        While (True)
            Dim wnds As New WinlucyRichiediStringa(gsMsg_ComuneNascita, comuneNascita)
            wnds.Text = gsMsg_ComuneNascita : wnds.ShowDialog() : comuneNascita = wnds.Value
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            ElseIf comuneNascita <> "" Then
                Exit While
            Else
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Provincia di nascita
        Dim provinciaNascita As String = ""
        ' Resizing to -1 leaves the previous dialog with an empty item array before a new dialog
        ' instance replaces it.
        ReDim Preserve selS.stringhe(-1)
        'Ricavo array di stringhe da enumeratore
        Dim stringArray As String() = [Enum].GetNames(GetType(PROVINCIA_REGISTRAZIONE))
        ' A fresh dialog instance is used so the previous menu's items and result do not carry
        ' over. Items are the province names in value order, and the chosen name stays text until
        ' the final confirmation converts it.
        selS = New SelezionaStringaInLista
        selS.sLabel = gsMsg_ProvinciaNascita
        iSize = 0
        For Each sTmp In stringArray
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next : index = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                ' CStr keeps the selected name, for example "Milano"; it is parsed to "51" only
                ' after the final Yes.
                provinciaNascita = CStr(selS.sResult)
                index = selS.iResult
                Exit While
            End If
        End While

        'Data di nascita
        Dim giornoNascita As Integer = 1
        Dim meseNascita As Integer = 1
        ' The date step starts from 1/1/1972, and the same three variables are passed in both
        ' argument groups, so the result is written back into them. A False result from
        ' RichiediGGMMAAFinoAdOggi is treated as a cancel and leads to the abandon question; No
        ' asks for the date again.
        Dim annoNascita As Integer = 1972
        While True
            If RichiediGGMMAAFinoAdOggi(giornoNascita, meseNascita, annoNascita, giornoNascita, meseNascita, annoNascita) = True Then
                Exit While
            Else
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            End If
        End While

        'Indirizzo di residenza
        Dim indirizzoResidenza As String = ""
        ' Required residence address, using the same pattern as the other text fields.
        While (True)
            Dim wnds As New WinlucyRichiediStringa(gsMsg_IndResidenza, indirizzoResidenza)
            wnds.Text = gsMsg_IndResidenza : wnds.ShowDialog() : indirizzoResidenza = wnds.Value
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            ElseIf indirizzoResidenza <> "" Then
                Exit While
            Else
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Comune di Residenza
        Dim comuneResidenza As String = ""
        ' Required residence town; an empty entry shows the required-field message.
        While (True)
            Dim wnds As New WinlucyRichiediStringa(gsMsg_ComuneResidenza, comuneResidenza)
            wnds.Text = gsMsg_ComuneResidenza : wnds.ShowDialog() : comuneResidenza = wnds.Value
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            ElseIf comuneResidenza <> "" Then
                Exit While
            Else
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Provincia di residenza
        Dim provinciaResidenza As String = ""
        'Ricavo array di stringhe da enumeratore
        stringArray = [Enum].GetNames(GetType(PROVINCIA_REGISTRAZIONE))
        ' Residence province menu, rebuilt from the enum in value order exactly like the birth
        ' province menu.
        selS = New SelezionaStringaInLista
        selS.sLabel = gsMsg_ProvinciaResidenza
        iSize = 0
        For Each sTmp In stringArray
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next : index = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                provinciaResidenza = CStr(selS.sResult)
                index = selS.iResult
                Exit While
            End If
        End While

        'Regione di residenza
        Dim regioneResidenza As String = ""
        ' Region menu built from RegioniDItalia; the chosen text is sent as is.
        selS = New SelezionaStringaInLista
        selS.sLabel = "Seleziona Regione residenza"
        iSize = 0
        For Each sTmp In RegioniDItalia
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next : index = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                regioneResidenza = CStr(selS.sResult)
                index = selS.iResult
                Exit While
            End If
        End While

        'Stato di residenza
        Dim statoResidenza As String = ""
        ' Country menu. Its items are copied with an explicit index into an array sized once to
        ' the full list instead of being grown one slot at a time.
        selS = New SelezionaStringaInLista
        selS.sLabel = "Seleziona Stato residenza"
        iSize = 0
        Dim idx_italia As Integer = 0
        ReDim Preserve selS.stringhe(StatiMondiali.Count - 1)
        For i As Integer = 0 To StatiMondiali.Count - 1
            selS.stringhe(iSize) = StatiMondiali(i)
            iSize += 1
            ' Records the position of "Italia" with a lowercase comparison, so letter case in the
            ' list does not matter for finding the default.
            If StatiMondiali(i).ToLower = "italia" Then idx_italia = i
        Next : index = idx_italia
        ' Because index starts at the Italia position, this is the only menu in the method whose
        ' preselection takes effect on first display.
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                statoResidenza = CStr(selS.sResult)
                index = selS.iResult
                Exit While
            End If
        End While

        'CAP di residenza
        Dim capResidenza As String = ""
        While (True)
            ' Postcode prompt with no special input type. Only non-emptiness is required, and the
            ' title is not set separately.
            Dim wnds As New WinlucyRichiediStringa("Cap", capResidenza)
            wnds.ShowDialog()
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                capResidenza = wnds.Value
                If capResidenza <> "" Then Exit While
                messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
            End If
        End While

        'Telefono
        Dim telefono As String = ""
        ' The three numbers are asked in sequence inside nested loops: home, office, then mobile.
        ' Each may be left empty, but after the mobile prompt they are checked together. If all
        ' three are empty, the message is shown and the whole sequence restarts, with the home
        ' number prefilled and the other two cleared.
        Dim telefonoUfficio As String = ""
        Dim cellulare As String = ""
        While (True)
            ' Home and mobile use the Numeri input type, while the office number uses a plain
            ' prompt.
            Dim wnds As New WinlucyRichiediStringa(gsMsg_Telefono, telefono, WinlucyRichiediStringa.InputType.Numeri)
            wnds.Text = gsMsg_Telefono : wnds.ShowDialog()
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                telefono = wnds.Value
                telefonoUfficio = ""
                While (True)
                    ' Cancelling the office prompt and answering No reopens only this prompt; the
                    ' home number already entered is kept.
                    Dim wnds2 As New WinlucyRichiediStringa(gsMsg_Telefono & " ufficio", telefonoUfficio)
                    wnds2.ShowDialog()
                    If wnds2.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                        If SN.sResult = gsMsg_Si Then
                            Return False
                        End If
                    Else
                        telefonoUfficio = wnds2.Value
                        cellulare = ""
                        While (True)
                            Dim wnds3 As New WinlucyRichiediStringa("Cellulare", cellulare, WinlucyRichiediStringa.InputType.Numeri)
                            wnds3.Text = "Cellulare" : wnds3.ShowDialog()
                            If wnds3.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                                If SN.sResult = gsMsg_Si Then
                                    Return False
                                End If
                            Else
                                cellulare = wnds3.Value
                                Exit While
                            End If
                        End While
                        Exit While
                    End If
                End While
                ' And evaluates all three comparisons. For example, empty home, empty office and a
                ' mobile of "333" pass, because one of them is non-empty.
                If telefono = "" And telefonoUfficio = "" And cellulare = "" Then
                    messaggio.sLabel = "Devi inserire almeno un numero di telefono! Premi invio"
                    messaggio.ShowDialog()
                Else
                    Exit While
                End If
            End If
        End While

        'Tipo disabilità 
        Dim invalidita_tipo_disabilita As String = ""
        'Ricavo array di stringhe da enumeratore
        stringArray = [Enum].GetNames(GetType(INVALIDITA_TIPO_DISABILITA_REGISTRAZIONE))
        ' Disability choices come from INVALIDITA_TIPO_DISABILITA_REGISTRAZIONE in value order and
        ' are converted to their number after confirmation, for example Ipovedente to "2".
        selS = New SelezionaStringaInLista
        selS.sLabel = "Seleziona disabilità"
        iSize = 0
        For Each sTmp In stringArray
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next : index = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                invalidita_tipo_disabilita = CStr(selS.sResult)
                index = selS.iResult
                Exit While
            End If
        End While

        'Dettagli
        Dim dettagli As String = ""
        ' Details are optional: any text, including empty, ends the loop, and RichiestaRegister
        ' omits an empty value.
        While (True)
            Dim wnds As New WinlucyRichiediStringa("Dettagli disabilità", dettagli)
            wnds.ShowDialog()
            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                dettagli = wnds.Value
                Exit While
            End If
        End While

        'Tipo di disabilità 
        Dim invalidita_tipo As String = ""
        'Ricavo array di stringhe da enumeratore
        stringArray = [Enum].GetNames(GetType(INVALIDITA_TIPOLOGIA_REGISTRAZIONE))
        ' Only Permanente and Temporanea are offered, and they later become "0" and "1".
        selS = New SelezionaStringaInLista
        selS.sLabel = "Seleziona tipo disabilità"
        iSize = 0
        For Each sTmp In stringArray
            ReDim Preserve selS.stringhe(iSize)
            selS.stringhe(iSize) = sTmp
            iSize += 1
        Next : index = -1
        While (True)
            If index <> -1 Then selS.iElemToSelect = index
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then
                    Return False
                End If
            Else
                invalidita_tipo = CStr(selS.sResult)
                index = selS.iResult
                Exit While
            End If
        End While

        'In qualità di
        Dim inqualitadi As String = ""
        ' Asked only for the parent or guardian and the organisation types, each with its own
        ' list. For a single adult inqualitadi stays empty and RichiestaRegister leaves it out.
        If tipologia = "Genitore o tutore minore" Or tipologia = "Ente" Then
            selS = New SelezionaStringaInLista
            selS.sLabel = "Seleziona in qualità di"
            iSize = 0
            If tipologia = "Genitore o tutore minore" Then
                For Each sTmp In GENITORE_MINORE_IN_QUALITA_DI_REGISTRAZIONE
                    ReDim Preserve selS.stringhe(iSize)
                    selS.stringhe(iSize) = sTmp
                    iSize += 1
                Next
            ElseIf tipologia = "Ente" Then
                For Each sTmp In ENTE_IN_QUALITA_DI_REGISTRAZIONE
                    ReDim Preserve selS.stringhe(iSize)
                    selS.stringhe(iSize) = sTmp
                    iSize += 1
                Next
            End If
            index = -1
            While (True)
                If index <> -1 Then selS.iElemToSelect = index
                selS.ShowDialog()
                If selS.escape = True Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                Else
                    inqualitadi = CStr(selS.sResult)
                    index = selS.iResult
                    Exit While
                End If
            End While
        End If

        'Ente 
        Dim ente As String = ""
        ' The organisation name is required, and asked only when the type is the organisation
        ' caption; for other types ente stays empty and is not sent.
        If tipologia = "Ente" Then
            While True
                Dim wnds As New WinlucyRichiediStringa("Ente", ente)
                wnds.ShowDialog()
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                Else
                    ente = wnds.Value()
                    If ente <> "" Then Exit While
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Nome minore
        Dim nomeMinore As String = ""
        ' From here to the minor's postcode, every prompt runs only for the parent or guardian
        ' caption. For other types these strings stay empty and the minor's date parts stay 0, so
        ' none of them is sent.
        If tipologia = "Genitore o tutore minore" Then
            While (True)
                Dim wnds As New WinlucyRichiediStringa(gsMsg_Nome & " minore", nomeMinore)
                wnds.Text = gsMsg_Nome & " minore" : wnds.ShowDialog() : nomeMinore = wnds.Value
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                ElseIf nomeMinore <> "" Then
                    Exit While
                Else
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Cognome minore
        Dim cognomeMinore As String = ""
        ' Required surname of the minor, with the same edit-and-retry loop as the adult's.
        If tipologia = "Genitore o tutore minore" Then
            While (True)
                Dim wnds As New WinlucyRichiediStringa(gsMsg_Cognome & " minore", cognomeMinore)
                wnds.Text = gsMsg_Cognome & " minore" : wnds.ShowDialog() : cognomeMinore = wnds.Value
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                ElseIf cognomeMinore <> "" Then
                    Exit While
                Else
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Data di nascita del minore
        Dim giornoNascitaMinore As Integer
        Dim meseNascitaMinore As Integer
        Dim annoNascitaMinore As Integer
        If tipologia = "Genitore o tutore minore" Then
            While True
                ' Passes -1 for the last three arguments instead of current values. The three
                ' outputs start at 0, which after conversion to text is the value
                ' RichiestaRegister skips.
                If RichiediGGMMAAFinoAdOggi(giornoNascitaMinore, meseNascitaMinore, annoNascitaMinore, -1, -1, -1) = True Then
                    Exit While
                Else
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                End If
            End While
        End If

        'Comune di nascita minore
        Dim comuneNascitaMinore As String = ""
        ' Required birth town of the minor; no title is set on this prompt.
        If tipologia = "Genitore o tutore minore" Then
            While (True)
                Dim wnds As New WinlucyRichiediStringa(gsMsg_ComuneNascita & " minore", comuneNascitaMinore)
                wnds.ShowDialog() : comuneNascitaMinore = wnds.Value
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                ElseIf comuneNascitaMinore <> "" Then
                    Exit While
                Else
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Provincia di nascita minore
        Dim provinciaNascitaMinore As String = ""
        If tipologia = "Genitore o tutore minore" Then
            ' Empties the previous dialog's items before the minor's birth province menu is built
            ' on a new dialog instance.
            ReDim Preserve selS.stringhe(-1)
            'Ricavo array di stringhe da enumeratore
            stringArray = [Enum].GetNames(GetType(PROVINCIA_REGISTRAZIONE))
            selS = New SelezionaStringaInLista
            selS.sLabel = "Seleziona provincia nascita minore"
            iSize = 0
            For Each sTmp In stringArray
                ReDim Preserve selS.stringhe(iSize)
                selS.stringhe(iSize) = sTmp
                iSize += 1
            Next : index = -1
            While (True)
                If index <> -1 Then selS.iElemToSelect = index
                selS.ShowDialog()
                If selS.escape = True Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                Else
                    provinciaNascitaMinore = CStr(selS.sResult)
                    index = selS.iResult
                    Exit While
                End If
            End While
        End If

        'Indirizzo di residenza minore
        Dim indirizzoResidenzaMinore As String = ""
        ' Required residence address of the minor, with no prefill from the adult's address.
        If tipologia = "Genitore o tutore minore" Then
            While (True)
                Dim wnds As New WinlucyRichiediStringa(gsMsg_IndResidenza & " minore", indirizzoResidenzaMinore)
                wnds.ShowDialog() : indirizzoResidenzaMinore = wnds.Value
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                ElseIf indirizzoResidenzaMinore <> "" Then
                    Exit While
                Else
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Comune di Residenza minore
        Dim comuneResidenzaMinore As String = ""
        ' Required residence town of the minor.
        If tipologia = "Genitore o tutore minore" Then
            While (True)
                Dim wnds As New WinlucyRichiediStringa(gsMsg_ComuneResidenza & " minore", comuneResidenzaMinore)
                wnds.ShowDialog() : comuneResidenzaMinore = wnds.Value
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                ElseIf comuneResidenzaMinore <> "" Then
                    Exit While
                Else
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Provincia di residenza minore
        Dim provinciaResidenzaMinore As String = ""
        ' Residence province of the minor, built from the same enum in value order and converted
        ' only when non-empty.
        If tipologia = "Genitore o tutore minore" Then
            'Ricavo array di stringhe da enumeratore
            stringArray = [Enum].GetNames(GetType(PROVINCIA_REGISTRAZIONE))
            selS = New SelezionaStringaInLista
            selS.sLabel = "Seleziona provincia residenza minore"
            iSize = 0
            For Each sTmp In stringArray
                ReDim Preserve selS.stringhe(iSize)
                selS.stringhe(iSize) = sTmp
                iSize += 1
            Next : index = -1
            While (True)
                If index <> -1 Then selS.iElemToSelect = index
                selS.ShowDialog()
                If selS.escape = True Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                Else
                    provinciaResidenzaMinore = CStr(selS.sResult)
                    index = selS.iResult
                    Exit While
                End If
            End While
        End If

        'Cap residenza minore
        Dim capResidenzaMinore As String = ""
        ' Required postcode of the minor, using a plain prompt like the adult postcode.
        If tipologia = "Genitore o tutore minore" Then
            While (True)
                Dim wnds As New WinlucyRichiediStringa("Cap residenza minore", capResidenzaMinore)
                wnds.ShowDialog()
                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                    If SN.sResult = gsMsg_Si Then
                        Return False
                    End If
                Else
                    capResidenzaMinore = wnds.Value
                    If capResidenzaMinore <> "" Then Exit While
                    messaggio.sLabel = gsMsg_DatoObbligat : messaggio.ShowDialog()
                End If
            End While
        End If

        'Richiesta conferme
        Dim sMsg As New Messaggio
        ' Announces the privacy notice, then shows the text resource until the user accepts.
        ' Escape on the acceptance question asks whether to abandon, and No returns to the
        ' question. Declining acceptance shows the mandatory message and offers a re-read: Yes
        ' shows the text again, anything else returns straight to the question without the text.
        sMsg.sLabel = gsMsg_LeggerePrivacy : sMsg.ShowDialog()
        While (True)
            Dim diagTesto As New VisualizzaTesto()
            ' sRisorsaDaVisualizzare names the text resource to display, and bLetturaAutomatica
            ' follows the global auto-read setting, as for every text viewer in this class.
            diagTesto.sRisorsaDaVisualizzare = "Privacy Feltre"
            diagTesto.bLetturaAutomatica = gbAutoReadMode
            diagTesto.ShowDialog()
FaiDomandaPrivacy:
            ' SN is shared by every question in this method, so its label, default and escape
            ' options are set again before each use.
            SN.sLabel = "Accetto le condizioni sul Trattamento dei dati personali?" : SN.defaultOption = True : SN.escape = False : SN.ShowDialog()
            If SN.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.escape = False : SN.ShowDialog()
                If SN.sResult = gsMsg_Si Then Return False Else GoTo FaiDomandaPrivacy
            ElseIf SN.sResult = gsMsg_Si Then
                Exit While
            Else
                sMsg.sLabel = gsMsg_SiObbligatorio : sMsg.ShowDialog()
                SN.sLabel = gsMsg_RileggerePrivacy : SN.defaultOption = True : SN.escape = False : SN.ShowDialog()
                If SN.escape = True OrElse SN.sResult <> gsMsg_Si Then GoTo FaiDomandaPrivacy
            End If
        End While

        ' Builds a summary list of every value, adding the type-specific lines only for the types
        ' that asked them. It then shows the summary and the final question; every path through
        ' this block ends in a Return.
        While (True)
            'Elenco elementi inseriti
            Dim sElenco As New List(Of String)
            sElenco.Add("Tipologia: " & tipologia)
            sElenco.Add("Prefisso: " & prefisso)
            sElenco.Add(gsMsg_NomeSpazio & nome)
            sElenco.Add(gsMsg_CognomeSpazio & cognome)
            sElenco.Add(gsMsg_EmailSpazio & email)
            sElenco.Add(gsMsg_CodFiscSpazio & cf)
            sElenco.Add(gsMsg_ComuneNascitaSpazio & comuneNascita)
            sElenco.Add(gsMsg_ProvNascitaSpazio & provinciaNascita)
            ' Dates are shown day-month-year from the integers without zero padding, for example
            ' 5-3-1980.
            sElenco.Add(gsMsg_DataNascitaSpazio & giornoNascita.ToString() & "-" & meseNascita.ToString & "-" & annoNascita.ToString)
            sElenco.Add(gsMsg_IndResidSpazio & indirizzoResidenza)
            sElenco.Add(gsMsg_ComuneResidSpazio & comuneResidenza)
            sElenco.Add(gsMsg_ProvResidSpazio & provinciaResidenza)
            sElenco.Add("Regione residenza " & regioneResidenza)
            sElenco.Add("Stato residenza " & statoResidenza)
            sElenco.Add("Cap residenza " & capResidenza)
            sElenco.Add("Telefono " & telefono)
            sElenco.Add("Telefono ufficio " & telefonoUfficio)
            sElenco.Add("Cellulare " & cellulare)
            sElenco.Add("Disabilità " & invalidita_tipo_disabilita)
            sElenco.Add("Dettagli " & dettagli)
            sElenco.Add("Tipo disabilità " & invalidita_tipo)
            ' The in-qualità-di line appears for both the organisation and parent types, matching
            ' the condition under which it was asked.
            If tipologia = "Ente" Or tipologia = "Genitore o tutore minore" Then sElenco.Add("In qualità di " & inqualitadi)
            If tipologia = "Ente" Then sElenco.Add("Ente " & ente)
            If tipologia = "Genitore o tutore minore" Then
                sElenco.Add("Nome minore " & nomeMinore)
                sElenco.Add("Cognome minore " & cognomeMinore)
                sElenco.Add(gsMsg_DataNascitaSpazio & giornoNascitaMinore.ToString & "-" & meseNascitaMinore.ToString & "-" & annoNascitaMinore.ToString)
                sElenco.Add(gsMsg_ComuneNascitaSpazio & " minore " & comuneNascitaMinore)
                sElenco.Add(gsMsg_ProvNascitaSpazio & " minore " & provinciaNascitaMinore)
                sElenco.Add(gsMsg_IndResidSpazio & " minore " & indirizzoResidenzaMinore)
                sElenco.Add(gsMsg_ComuneResidSpazio & " minore " & comuneResidenzaMinore)
                sElenco.Add(gsMsg_ProvResidSpazio & " minore " & provinciaResidenzaMinore)
                sElenco.Add("Cap residenza minore" & capResidenzaMinore)
            End If

RecapDati:
            'Recap finale dati inseriti
            selS = New SelezionaStringaInLista
            ' The summary is shown in the menu dialog. Choosing any line simply continues, while
            ' escape asks whether to abandon, and No jumps back to RecapDati to show it again.
            selS.sLabel = gsMsg_Riepilogo
            ReDim Preserve selS.stringhe(sElenco.Count - 1)
            For i = 0 To sElenco.Count - 1
                selS.stringhe(i) = sElenco(i)
            Next
            selS.ShowDialog()
            If selS.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.ShowDialog() : SN.escape = False
                If SN.sResult = gsMsg_Si Then Return False Else GoTo RecapDati
            End If

            'Conferma richiesta?
FaiDomanda:
            ' A No answer returns False, exactly like abandoning; escape asks about abandoning and
            ' otherwise repeats the question.
            SN.sLabel = gsMsg_ConfermareRich : SN.defaultOption = True : SN.escape = False : SN.ShowDialog()
            If SN.escape = True Then
                SN.sLabel = gsMsg_Annullare : SN.ShowDialog() : SN.escape = False
                If SN.sResult = gsMsg_Si Then Return False Else GoTo FaiDomanda
            End If

            If SN.sResult = gsMsg_Si Then
                'Trasforma stringhe risposta per invio corretto ai servizi Feltre.
                If tipologia = "Singola persona maggiorenne" Then
                    ' The service expects a single letter for the type, so each caption is mapped
                    ' to s, g or e; a caption outside the three would be sent unchanged.
                    tipologia = "s"
                ElseIf tipologia = "Genitore o tutore minore" Then
                    tipologia = "g"
                ElseIf tipologia = "Ente" Then
                    tipologia = "e"
                End If

                ' Each Enum.Parse turns a chosen name back into its enum value, CInt makes it a
                ' number, and assigning it to the String variable stores its text. For example
                ' "Milano" becomes "51", "Ipovedente" "2" and "Temporanea" "1". An empty or
                ' unknown name throws, and the empty Catch leaves the original text in place.
                Try : provinciaNascita = CInt([Enum].Parse(GetType(PROVINCIA_REGISTRAZIONE), provinciaNascita)) : Catch ex As Exception : End Try
                Try : provinciaResidenza = CInt([Enum].Parse(GetType(PROVINCIA_REGISTRAZIONE), provinciaResidenza)) : Catch ex As Exception : End Try
                Try : invalidita_tipo_disabilita = CInt([Enum].Parse(GetType(INVALIDITA_TIPO_DISABILITA_REGISTRAZIONE), invalidita_tipo_disabilita)) : Catch ex As Exception : End Try
                Try : invalidita_tipo = CInt([Enum].Parse(GetType(INVALIDITA_TIPOLOGIA_REGISTRAZIONE), invalidita_tipo)) : Catch ex As Exception : End Try
                ' The minor's provinces are converted only when set, since they stay empty for the
                ' other registration types.
                Try
                    If provinciaNascitaMinore <> "" Then provinciaNascitaMinore = CInt([Enum].Parse(GetType(PROVINCIA_REGISTRAZIONE), provinciaNascitaMinore))
                Catch ex As Exception
                End Try
                Try
                    If provinciaResidenzaMinore <> "" Then provinciaResidenzaMinore = CInt([Enum].Parse(GetType(PROVINCIA_REGISTRAZIONE), provinciaResidenzaMinore))
                Catch ex As Exception
                End Try


                ' p is ByRef, so these assignments reach the caller's structure. Integer dates are
                ' stored as text, so 1972 becomes "1972", and a minor date that was never asked
                ' stays 0 and is stored as "0".
                p.sTipologia = tipologia
                p.sPrefisso = prefisso
                p.sNome = nome
                p.sCognome = cognome
                p.sEmail = email
                p.sPassword = password
                p.sCodiceFiscale = cf
                p.sComuneNascita = comuneNascita
                p.sProvinciaNascita = provinciaNascita
                p.sGiornoNascita = giornoNascita
                p.sMeseNascita = meseNascita
                p.sAnnoNascita = annoNascita
                p.sIndirizzoResidenza = indirizzoResidenza
                p.sComuneResidenza = comuneResidenza
                p.sProvinciaResidenza = provinciaResidenza
                p.sRegioneResidenza = regioneResidenza
                p.sStatoResidenza = statoResidenza
                p.sCapResidenza = capResidenza
                p.sTelefono = telefono
                p.sTelefonoUfficio = telefonoUfficio
                p.sCellulare = cellulare
                p.sInvaliditaTipoDisabilita = invalidita_tipo_disabilita
                p.sInvaliditaDettagli = dettagli
                p.sInvaliditaTipo = invalidita_tipo
                p.sInQualitaDi = inqualitadi
                p.sEnte = ente
                p.sNomeMinore = nomeMinore
                p.sCognomeMinore = cognomeMinore
                p.sComuneNascitaMinore = comuneNascitaMinore
                p.sProvinciaNascitaMinore = provinciaNascitaMinore
                p.sGiornoNascitaMinore = giornoNascitaMinore
                p.sMeseNascitaMinore = meseNascitaMinore
                p.sAnnoNascitaMinore = annoNascitaMinore
                p.sIndirizzoResidenzaMinore = indirizzoResidenzaMinore
                p.sComuneResidenzaMinore = comuneResidenzaMinore
                p.sProvinciaResidenzaMinore = provinciaResidenzaMinore
                p.sCapResidenzaMinore = capResidenzaMinore

                Return True
            Else
                Return False
            End If
        End While
        Return True
    End Function

    ''' <summary>
    ''' The whole interactive session runs inside Shown, after the form is visible. When
    ''' GestisciLibroParlatoFeltre returns, the form closes itself, so showing the form both starts
    ''' and ends the feature.
    ''' </summary>
    Private Sub LibroParlatoFeltre_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Skips the session when the form is already closing.
        If bStoUscendo = True Then Exit Sub
        If bFullScreen = True Then statoForm.Maximize(Me)
        GestisciLibroParlatoFeltre()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the top-level command loop. Each pass shows the three commands and dispatches on the
    ''' chosen caption, and escape returns to Shown, which closes the form. Deep branches jump back
    ''' with GoTo Ricominciodaccapo, which reenters the While and shows the menu again with the last
    ''' command preselected through iCurrIndex. Login either saves typed credentials, registers a
    ''' new account, or logs in and enters a nested search loop that returns here on escape.
    ''' </summary>
    Private Sub GestisciLibroParlatoFeltre()
        If bStoUscendo = True Then Exit Sub

        Dim sMini As New Messaggio
        Dim sSN As New SiNo
        Dim sMsg As New Messaggio
        ' Holds the caption of the chosen command, not a file name; the branches below compare it
        ' with the captions listed next.
        Dim sNomefileTXT As String = ""
        Dim sel As New SelezionaStringaInLista
        sel.sLabel = "Seleziona comando"
        Dim index As Integer = 0
        Dim tmp As String
        ' These captions are compared literally in the If chain below, so editing one requires
        ' editing its comparison too.
        Dim stringheComandiAvvio As New List(Of String) From {
            "Login",
            "Audiolibri gratuiti",
            "Copia Audiolibro su Disco Rimovibile"
        }
        For Each tmp In stringheComandiAvvio
            ReDim Preserve sel.stringhe(index)
            sel.stringhe(index) = tmp
            index += 1
        Next
        Dim iCurrIndex As Integer = -1  ' Serve per poter gestire la provenienza dall'elenco da cui si decide di uscire
' Jump target used by every branch that wants the main menu shown again; the loop below keeps
' iCurrIndex, so the previous choice stays highlighted.
Ricominciodaccapo:
        While (True)
            If iCurrIndex <> -1 Then sel.iElemToSelect = iCurrIndex
            sel.ShowDialog()
            If sel.escape = True Then
                Exit While
            Else
                iCurrIndex = sel.iResult
                sNomefileTXT = sel.sResult
                If sNomefileTXT = "Login" Then
                    ' With no saved account file, or one that cannot be read, the user sees the
                    ' service description and is asked whether an account already exists.
                    ' Otherwise the saved email and password fill the fields and login runs at
                    ' once.
                    If Not LoadAccountSettingsFeltre(sEmailAccountFeltre, sPasswordAccountFeltre, NOMEFILE_ACCOUNT_FELTRE) Then
                        Dim st1 As New VisualizzaTesto
                        st1.sRisorsaDaVisualizzare = "CILP Feltre"
                        st1.bLetturaAutomatica = gbAutoReadMode
                        st1.ShowDialog()
                        sSN.sLabel = "Hai già un account per il Libro Parlato di Feltre?"
                        sSN.escape = False
                        sSN.ShowDialog()
                        If sSN.sResult = gsMsg_Si Then
                            'Richiedo email
                            Dim email As String = ""
' Reentry point for invalid or empty email input; email keeps the last text, so the prompt reopens
' prefilled.
InserisciEmailVarFeltre:
                            Dim wnds As New WinlucyRichiediStringa(gsMsg_InserisciEmail, email, WinlucyRichiediStringa.InputType.Email)
                            wnds.Text = gsMsg_InserisciEmail : wnds.ShowDialog()
                            If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                sSN.sLabel = gsMsg_Annullare : sSN.escape = False : sSN.ShowDialog()
                                If sSN.sResult = gsMsg_Si Then
' This label sits inside the cancel branch so that a cancelled password prompt further down can
' jump here and from here back to the main menu.
RitornoDaDomandaRichiestaRegistrazione:
                                    GoTo Ricominciodaccapo
                                Else
                                    GoTo InserisciEmailVarFeltre
                                End If
                            Else
                                email = wnds.Value
                                If email = "" Then
                                    sMsg.sLabel = gsMsg_DatoObbligat : sMsg.ShowDialog()
                                    GoTo InserisciEmailVarFeltre
                                Else
                                    If EmailValidation(email) = False Then
                                        sMsg.sLabel = gsMsg_EmailSpazio & email & gsMsg_SpazioNonValida : sMsg.ShowDialog()
                                        GoTo InserisciEmailVarFeltre
                                    Else
                                        ' The password is only required to be non-empty here, with
                                        ' no second entry, since it belongs to an existing
                                        ' account.
                                        Dim password As String
                                        While (True)
                                            Dim wnds2 As New WinlucyRichiediStringa(gsMsg_InsPwd, "", WinlucyRichiediStringa.InputType.Password)
                                            wnds2.Text = gsMsg_InsPwd : wnds2.ShowDialog() : password = wnds2.Value
                                            If wnds2.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                                sSN.sLabel = gsMsg_Annullare : sSN.escape = False : sSN.ShowDialog()
                                                If sSN.sResult = gsMsg_Si Then GoTo RitornoDaDomandaRichiestaRegistrazione
                                            Else
                                                If password = "" Then
                                                    sMsg.sLabel = gsMsg_PwdNonValida : sMsg.ShowDialog()
                                                Else
                                                    Exit While
                                                End If
                                            End If
                                        End While
                                        ' The typed credentials are saved before the first login
                                        ' attempt, and the fields are set only if saving
                                        ' succeeded. The jump goes into the login code, past the
                                        ' account-file check; a save failure returns to the menu
                                        ' with an error.
                                        If SaveAccountSettingsFeltre(email, password, NOMEFILE_ACCOUNT_FELTRE) = True Then
                                            sEmailAccountFeltre = email
                                            sPasswordAccountFeltre = password
                                            GoTo EseguiLogin_FunzioneRicerca
                                        Else
                                            sMsg.sLabel = "Errore nel salvataggio dell'account in locale. Premi invio." : sMsg.ShowDialog()
                                            GoTo Ricominciodaccapo
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' escape is True here; any answer other than Yes goes back to the main
                            ' menu.
                            sSN.sLabel = "Vuoi registrarti al Libro Parlato di Feltre?" : sSN.escape = True : sSN.ShowDialog()
                            If sSN.sResult = gsMsg_Si Then
                                Dim datiPersona As New DATI_PERSONA_RICHIEDENTE_SERVIZIO_FELTRE
                                If NewRequestDatiPersonaLibroParlatoFeltre(datiPersona) = True Then
                                    Dim tmp1 As String = "Registrazione in corso, attendere..."
                                    ' The status text is written to MessaggioTesto and passed to
                                    ' Braille.BrailleOutString and Speech.SayString. DoEvents then
                                    ' lets the form repaint before the blocking web request.
                                    MessaggioTesto.Text = tmp1 : Braille.BrailleOutString(tmp1, tmp1.Length, False, 0, -1, -1) : Speech.SayString(tmp1, 0)
                                    System.Windows.Forms.Application.DoEvents()
                                    Dim CaiBoss As Boolean = False
                                    Dim ris_register = New MyRispostaRegister
                                    ' RichiestaRegister returns Nothing on any exception, so a
                                    ' missing reply and a status other than ok, compared after
                                    ' ToLower, both count as failure and return to the menu.
                                    ris_register = RichiestaRegister(datiPersona)
                                    If ris_register IsNot Nothing Then
                                        If ris_register._status.ToLower <> "ok" Then
                                            sMini.sLabel = "Registrazione fallita.  Errore " & ris_register._error & " " & gsMsg_PremiInvioPerCont : sMini.ShowDialog()
                                            CaiBoss = True
                                        End If
                                    Else
                                        sMini.sLabel = "Registrazione fallita. " & gsMsg_PremiInvioPerCont : sMini.ShowDialog()
                                        CaiBoss = True
                                    End If
                                    If CaiBoss = True Then
                                        GoTo Ricominciodaccapo
                                    Else
                                        sMini.sLabel = "Registrazione terminata con successo. Premi invio." : sMini.ShowDialog()
                                        ' After a successful registration the entered credentials
                                        ' are saved locally, so the next Login choice finds them
                                        ' and logs in directly. The menu is shown again whether or
                                        ' not saving worked.
                                        If SaveAccountSettingsFeltre(datiPersona.sEmail, datiPersona.sPassword, NOMEFILE_ACCOUNT_FELTRE) = True Then
                                            sMini.sLabel = "Riceverà una mail di riepilogo con le istruzioni per l'abbonamento. Premi invio." : sMini.ShowDialog()
                                        Else
                                            sMini.sLabel = "Errore nel salvataggio dell'account in locale. Premi invio." : sMini.ShowDialog()
                                        End If
                                        GoTo Ricominciodaccapo
                                    End If
                                Else
                                    ' Reached when the questionnaire was abandoned or declined.
                                    ' Flow then falls to the end of the If chain and the menu loop
                                    ' repeats.
                                    sMini.sLabel = "Registrazione fallita. Premi invio." : sMini.ShowDialog()
                                End If
                            Else
                                GoTo Ricominciodaccapo
                            End If
                        End If
                    Else
                        'Eseguo login
EseguiLogin_FunzioneRicerca:
                        ' Login entry, reached directly with credentials loaded from the file or
                        ' by GoTo after new ones were saved.
                        Dim tmp2 As String = "Login in corso, attendere..."
                        MessaggioTesto.Text = tmp2 : Braille.BrailleOutString(tmp2, tmp2.Length, False, 0, -1, -1) : Speech.SayString(tmp2, 0)
                        System.Windows.Forms.Application.DoEvents()
                        Dim CaiBoss As Boolean = False
                        Dim ris_login = New MyRispostaLogin
                        ' RichiestaLogin returns Nothing on any network or parse error. Both that
                        ' and a status other than ok lead to the offer to delete the saved account
                        ' file, so the next Login asks for credentials instead of reusing rejected
                        ' ones.
                        ris_login = RichiestaLogin(sEmailAccountFeltre, sPasswordAccountFeltre)
                        If ris_login IsNot Nothing Then
                            If ris_login._status.ToLower <> "ok" Then
                                sMini.sLabel = "Login fallito per l'account " & sEmailAccountFeltre & " Errore " & ris_login._error
                                sMini.ShowDialog()
                                CaiBoss = True
                            End If
                        Else
                            sMini.sLabel = "Login fallito per l'account " & sEmailAccountFeltre
                            sMini.ShowDialog()
                            CaiBoss = True
                        End If
                        If CaiBoss = True Then
                            'Login non riuscito. Eliminare l'account locale?
                            Dim sn As New SiNo
                            ' The default answer is Yes. Deletion errors are caught and reported,
                            ' and in every case flow falls through to the end of the menu loop.
                            sn.defaultOption = True
                            sn.sLabel = "Eliminare l'account Feltre in locale?" : sn.escape = False : sn.ShowDialog()
                            If sn.sResult = gsMsg_Si Then
                                Try
                                    If IO.File.Exists(NOMEFILE_ACCOUNT_FELTRE) Then IO.File.Delete(NOMEFILE_ACCOUNT_FELTRE)
                                    sMini.sLabel = "Account eliminato in locale! Premi invio."
                                    sMini.ShowDialog()
                                Catch ex As Exception
                                    sMini.sLabel = "Errore durante l'eliminazione dell'account! Premi invio."
                                    sMini.ShowDialog()
                                End Try

                            End If
                        Else
                            'Memorizza il token per le ricerche successive
                            sToken = ris_login._data._token
                            'Seleziona ricerca da effettuare
                            Dim selSearch As New SelezionaStringaInLista
                            ' apSearch and the search-type menu are created once per login. The
                            ' search-type menu then loops until escape, which returns to the main
                            ' menu.
                            selSearch.sLabel = "Seleziona comando"
                            ' apSearch holds each result's description at the same index as the
                            ' result's menu item, link and size, so the four stay aligned by
                            ' position.
                            Dim apSearch As ArrayList = Nothing
                            apSearch = New ArrayList
                            apSearch.Clear()
                            Dim sTipoRicercaSemplice As String = ""
                            Dim selRicerca As New SelezionaStringaInLista
                            selRicerca.sLabel = "Catalogo audiolibri - "
                            index = 0
                            Dim stringheComandiRicerca As New List(Of String) From {
                                "Ricerca per Titolo",
                                "Ricerca per Autore",
                                "Ricerca per Materia",
                                "Ricerca per Lingua"
                            }
                            For Each tmp In stringheComandiRicerca
                                ReDim Preserve selRicerca.stringhe(index)
                                selRicerca.stringhe(index) = tmp
                                index += 1
                            Next
                            ' Remembers the last search type, so the search-type menu reopens on
                            ' it after a search or a cancel.
                            Dim iCurrIndexRicerca As Integer = -1
ElencoRicerche:
                            While (True)
                                If iCurrIndexRicerca <> -1 Then selRicerca.iElemToSelect = iCurrIndexRicerca
                                selRicerca.ShowDialog()
                                If selRicerca.escape = True Then
                                    GoTo Ricominciodaccapo
                                Else
                                    iCurrIndexRicerca = selRicerca.iResult
                                    sTipoRicercaSemplice = selRicerca.sResult
                                    ' Strips the shared prefix, leaving Titolo, Autore, Materia or
                                    ' Lingua for the Select Case. Only the chosen criterion is
                                    ' filled, and the others stay empty so RichiestaSearch omits
                                    ' them.
                                    sTipoRicercaSemplice = sTipoRicercaSemplice.Replace("Ricerca per ", "")
                                    Dim sTitolo As String = ""
                                    Dim sAutore As String = ""
                                    Dim sMateria As String = ""
                                    Dim sLingua As String = ""
                                    ' sDonatore is never filled in this flow, so the donor filter
                                    ' is never added to the query from here.
                                    Dim sDonatore As String = ""
                                    Select Case sTipoRicercaSemplice
                                        Case "Titolo"
ChiediTitolo:
                                            ' A title is required, and cancel returns to the
                                            ' search-type menu. The criteria are declared inside
                                            ' the loop, so every new search starts from empty
                                            ' fields.
                                            While (True)
                                                Dim wnds As New WinlucyRichiediStringa("Titolo", sTitolo)
                                                wnds.ShowDialog()
                                                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                                    GoTo ElencoRicerche
                                                Else
                                                    sTitolo = wnds.Value
                                                    If sTitolo = "" Then
                                                        sMini.sLabel = gsMsg_NomeNonPuoEssereVuoto : sMini.ShowDialog()
                                                    Else
                                                        Exit While
                                                    End If
                                                End If
                                            End While
                                        Case "Autore"
ChiediAutore:
                                            ' Required author text, handled exactly like the
                                            ' title.
                                            While (True)
                                                Dim wnds As New WinlucyRichiediStringa("Autore", sAutore)
                                                wnds.ShowDialog()
                                                If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                                    GoTo ElencoRicerche
                                                Else
                                                    sAutore = wnds.Value
                                                    If sAutore = "" Then
                                                        sMini.sLabel = gsMsg_NomeNonPuoEssereVuoto : sMini.ShowDialog()
                                                    Else
                                                        Exit While
                                                    End If
                                                End If
                                            End While
                                        Case "Materia"
                                            'Ricavo array di stringhe da enumeratore
                                            Dim optArray As String() = [Enum].GetNames(GetType(RICERCA_LIBRI_MATERIA_REGISTRAZIONE))
                                            ' Subject menu built from
                                            ' RICERCA_LIBRI_MATERIA_REGISTRAZIONE in value order;
                                            ' escape returns to the search-type menu.
                                            Dim selMateria As New SelezionaStringaInLista
                                            selMateria.sLabel = "Seleziona materia"
                                            index = 0
                                            For Each tmp In optArray
                                                ReDim Preserve selMateria.stringhe(index)
                                                selMateria.stringhe(index) = tmp
                                                index += 1
                                            Next
                                            Dim ind As Integer = -1
                                            ' ind is -1 right before this check, so no subject is
                                            ' preselected.
                                            If ind <> -1 Then selMateria.iElemToSelect = ind
                                            selMateria.ShowDialog()
                                            If selMateria.escape = True Then
                                                GoTo ElencoRicerche
                                            Else
                                                sMateria = selMateria.sResult
                                                ind = selMateria.iResult
                                                ' The chosen subject name becomes its number as
                                                ' text, for example Storia becomes "50". If parsing
                                                ' fails, the name itself is kept and sent.
                                                Try : sMateria = CInt([Enum].Parse(GetType(RICERCA_LIBRI_MATERIA_REGISTRAZIONE), sMateria)) : Catch ex As Exception : End Try
                                            End If
                                        Case "Lingua"
                                            'Ricavo array di stringhe da enumeratore
                                            Dim optArray As String() = [Enum].GetNames(GetType(LINGUA_REGISTRAZIONE))
                                            ' Language menu built the same way; escape returns to
                                            ' the search-type menu.
                                            Dim selLingua As New SelezionaStringaInLista
                                            selLingua.sLabel = "Seleziona lingua"
                                            index = 0
                                            For Each tmp In optArray
                                                ReDim Preserve selLingua.stringhe(index)
                                                selLingua.stringhe(index) = tmp
                                                index += 1
                                            Next
                                            Dim ind As Integer = -1
                                            If ind <> -1 Then selLingua.iElemToSelect = ind
                                            selLingua.ShowDialog()
                                            If selLingua.escape = True Then
                                                GoTo ElencoRicerche
                                            Else
                                                sLingua = selLingua.sResult
                                                ind = selLingua.iResult
                                                ' The chosen language becomes its number as text,
                                                ' for example Italiano becomes "8".
                                                Try : sLingua = CInt([Enum].Parse(GetType(LINGUA_REGISTRAZIONE), sLingua)) : Catch ex As Exception : End Try
                                            End If
                                    End Select

                                    tmp = "Ricerca in corso, attendere..."
                                    MessaggioTesto.Text = tmp : Braille.BrailleOutString(tmp, tmp.Length, False, 0, -1, -1) : Speech.SayString(tmp, 1)
                                    System.Windows.Forms.Application.DoEvents()
                                    Dim ris_search = New MyRispostaSearch
                                    ' Email, password and token are all sent. A Nothing reply,
                                    ' from any network or parse error, shows the no-book message
                                    ' and the search-type menu loops again.
                                    ris_search = RichiestaSearch(sEmailAccountFeltre, sPasswordAccountFeltre, sToken, sTitolo, sAutore, sMateria, sLingua, sDonatore)
                                    If ris_search IsNot Nothing Then
                                        sLibro = ""
                                        Dim esseLibro As New SelezionaStringaInLista
                                        Dim sLibroCorrente As String = ""
                                        Dim alLinks() As String = Nothing
                                        Dim alSizes() As Long = Nothing
                                        ' Cleared so descriptions from an earlier search cannot
                                        ' shift the index alignment with the new result list.
                                        If apSearch IsNot Nothing Then apSearch.Clear()
                                        ' Zero results return to the search-type menu. One or more
                                        ' set the caption to the count followed by the singular or
                                        ' plural suffix.
                                        If ris_search._data.Count = 0 Then
                                            sMini.sLabel = "Nessun libro trovato! Premi invio." : sMini.ShowDialog() : GoTo ElencoRicerche
                                        ElseIf ris_search._data.Count = 1 Then
                                            esseLibro.sLabel = CStr(ris_search._data.Count) & gsMsg_spazioTrovato
                                        Else
                                            esseLibro.sLabel = CStr(ris_search._data.Count) & gsMsg_spazioTrovati
                                        End If
                                        Dim myBook As MyBookResult
                                        index = 0
                                        For Each myBook In ris_search._data
                                            sLibroCorrente = ""
                                            ' The menu text is built as author, period, title,
                                            ' then size with " MB", each part only when non-empty;
                                            ' for example "Autore. Titolo 12.5 MB".
                                            If myBook._autore <> "" Then sLibroCorrente = myBook._autore & "."
                                            If myBook._titolo <> "" Then sLibroCorrente &= " " & myBook._titolo
                                            If myBook._dimensione <> "" Then sLibroCorrente &= " " & myBook._dimensione & " MB"
                                            ' Every result adds exactly one apSearch entry, an
                                            ' empty string when the description is missing or
                                            ' empty, to keep indexes aligned with the menu.
                                            If myBook._descrizione IsNot Nothing Then
                                                If myBook._descrizione <> "" Then
                                                    apSearch.Add(myBook._descrizione)
                                                Else
                                                    apSearch.Add("")
                                                End If
                                            Else
                                                apSearch.Add("")
                                            End If
                                            ReDim Preserve esseLibro.stringhe(index)
                                            ReDim Preserve alLinks(index)
                                            ReDim Preserve alSizes(index)
                                            esseLibro.stringhe(index) = sLibroCorrente
                                            alLinks(index) = myBook._link
                                            Dim dDimensione As Double = 0
                                            ' Parsed with the invariant culture, so a dot is the
                                            ' decimal separator whatever the system locale; "12.5"
                                            ' becomes 12,500,000 bytes. A size that does not parse
                                            ' leaves dDimensione at 0, so 0 is passed as the known
                                            ' length.
                                            Double.TryParse(myBook._dimensione, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, dDimensione)
                                            alSizes(index) = CLng(dDimensione * 1000000)
                                            index += 1
                                        Next
                                        ' Index of the last opened result, used to highlight it
                                        ' again when the list reappears after a download or a
                                        ' closed description.
                                        Dim iDescrCorrente As Integer = -1
                                        While (True)
                                            If iDescrCorrente <> -1 Then esseLibro.iElemToSelect = iDescrCorrente
                                            esseLibro.ShowDialog()
                                            If esseLibro.escape = True Then
                                                GoTo ElencoRicerche
                                            Else
                                                iDescrCorrente = esseLibro.iResult
                                                sLibro = esseLibro.sResult
                                                ' The whole menu line, size included, becomes the
                                                ' local file name after ReplaceWrongCharsOnFileName.
                                                ' For example "Autore. Titolo 12.5 MB" is saved with
                                                ' ".zip" appended.
                                                File.ReplaceWrongCharsOnFileName(sLibro)
                                                Dim sCorrentLink As String = alLinks(iDescrCorrente)
                                                ' Trim makes a description made only of spaces count
                                                ' as empty, so no text window is shown for it.
                                                Dim sCorrentDescrizione As String = apSearch(iDescrCorrente).ToString.Trim
                                                If Not sCorrentDescrizione Is Nothing AndAlso sCorrentDescrizione <> "" Then
                                                    Dim sSt As New VisualizzaTesto
                                                    sSt.sTestoDaVisualizzare = sLibro.ToUpper & "." & vbCrLf & sCorrentDescrizione
                                                    sSt.bLetturaAutomatica = gbAutoReadMode
                                                    sSt.ShowDialog()
                                                    ' Escape in the description viewer returns to the
                                                    ' result list without asking about the download.
                                                    If sSt.escape = True Then Continue While
                                                End If
                                                ' escape is True, and any answer other than Yes
                                                ' returns to the result list.
                                                sSN.sLabel = "Vuoi scaricare " & sLibro & "?" : sSN.escape = True : sSN.ShowDialog()
                                                If sSN.sResult = gsMsg_Si Then
                                                    Dim wfdvh As New FileDownloadViaHttp
                                                    ' knownLength receives the byte count derived from
                                                    ' the reported size in megabytes.
                                                    wfdvh.knownLength = CLng(alSizes(iDescrCorrente))
                                                    Dim sPathHttp As String = sCorrentLink : wfdvh.sNomeFileCompletodiPathHttp = sPathHttp
                                                    sLibro = sLibro & ".zip"
                                                    ' The zip is saved in CARTELLA_AUDIOLIBRI_DEFAULT
                                                    ' under the book name with .zip appended.
                                                    Dim sPathLocale As String = Path.Combine(CARTELLA_AUDIOLIBRI_DEFAULT, sLibro) : wfdvh.sNomeFileCompletodiPathLocale = sPathLocale
                                                    wfdvh.ShowDialog()
                                                    ' Unzipping and copying are skipped when
                                                    ' bGiaScaricatoStopDownload is set, and also when no
                                                    ' file exists at the local path afterwards.
                                                    If wfdvh.bGiaScaricatoStopDownload = False Then
                                                        If IO.File.Exists(sPathLocale) Then
                                                            If Path.GetExtension(sPathLocale).ToLower = ".zip" Then
                                                                Dim Winzip As New FileUnzip
                                                                Winzip.sNomeFileZIPCompletodiPathLocale = sPathLocale : Winzip.ShowDialog()
                                                                'Richiamo cartella audiolibro creata
                                                                If Winzip.errore <> 1 Then
                                                                    ' sNomePathLocaleFinaleLibro is read before Dispose;
                                                                    ' it gives the folder the archive was extracted
                                                                    ' into.
                                                                    Dim sRisult As String = Winzip.sNomePathLocaleFinaleLibro
                                                                    Winzip.Dispose()
                                                                    Try
                                                                        ' The extracted folder is renamed to the zip's name
                                                                        ' without extension. sRisult is then rebuilt from
                                                                        ' the parent directory plus that name, and TrimEnd
                                                                        ' removes a trailing separator so GetDirectoryName
                                                                        ' returns the real parent. A rename error is
                                                                        ' swallowed, and the original path is used.
                                                                        Dim sDirectory As String = Path.GetFileNameWithoutExtension(sPathLocale)
                                                                        If Directory.Exists(sRisult) = True Then
                                                                            My.Computer.FileSystem.RenameDirectory(sRisult, sDirectory)
                                                                            sRisult = Path.Combine(Path.GetDirectoryName(sRisult.TrimEnd(Path.DirectorySeparatorChar)), sDirectory)
                                                                        End If
                                                                    Catch ex As Exception
                                                                    End Try
                                                                    ' Offers to copy the book folder to a removable
                                                                    ' drive, after which the result list is shown again.
                                                                    GestisciCopiaCartellaLibroSuDiscoRimovibile(sRisult)
                                                                End If
                                                            Else
                                                                Exit Sub
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End While
                                    Else
                                        sMini.sLabel = "Nessun libro trovato! Premi invio." : sMini.ShowDialog()
                                    End If
                                End If
                            End While
                        End If
                    End If
                ElseIf sNomefileTXT = "Audiolibri gratuiti" Then
                    ' Free-list flow; when it returns, the main menu loop repeats.
                    AudioLibriGratis()
                ElseIf sNomefileTXT = "Copia Audiolibro su Disco Rimovibile" Then
                    ' Copy command: lists the top-level folders of gsCartellaAudioLibri, one per
                    ' book, and passes the chosen full path to the copy routine.
                    Dim selLibro As New SelezionaStringaInLista
                    selLibro.sLabel = gsMsg_SelezionaLibro
                    Dim libro() As String  ' Contiene i nomi completi dei libri presenti su disco
                    Dim l() As String       ' Contiene i nomi dei libri senza path
                    index = 0
                    If Directory.Exists(gsCartellaAudioLibri) = False Then
                        ' A missing folder is created and reported as having no audiobooks, and
                        ' the menu returns.
                        File.CreateFolder(gsCartellaAudioLibri)
                        sMsg.sLabel = gsMsg_NessunAudiolibroNellaCartellaAudiolibri : sMsg.ShowDialog() : GoTo Ricominciodaccapo
                    Else
                        Dim tmpI As Integer
                        Dim tmpS As String
                        Dim audiolibriList As ReadOnlyCollection(Of String) = FileIO.FileSystem.GetDirectories(gsCartellaAudioLibri, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                        If audiolibriList.Count = 0 Then
                            sMsg.sLabel = gsMsg_NessunAudiolibroNellaCartellaAudiolibri : sMsg.ShowDialog() : GoTo Ricominciodaccapo
                        Else
                            For Each tmpS In audiolibriList
                                ' libro, l and the menu items are filled at the same index, so
                                ' iResult later selects the matching full path.
                                If Directory.Exists(tmpS) Then
                                    ReDim Preserve libro(index), l(index)
                                    libro(index) = tmpS
                                    l(index) = Path.GetFileName(tmpS)
                                    ReDim Preserve selLibro.stringhe(index)
                                    selLibro.stringhe(index) = l(index).ToString
                                    index = index + 1
                                End If
                            Next
                        End If
                        tmpI = -1
                        ' tmpI is -1 here, so no book is preselected.
                        If tmpI <> -1 Then selLibro.iElemToSelect = tmpI
                        selLibro.ShowDialog()
                        If selLibro.escape = True Then GoTo Ricominciodaccapo
                        Dim s As String = selLibro.sResult
                        tmpI = selLibro.iResult
                        ' iResult indexes libro, which was filled in step with the menu items, so
                        ' the full path matches the chosen name.
                        Dim sCartellaDaCopiareSuDisco As String = libro(tmpI)
                        Dim audiolibro As String = l(tmpI)
                        GestisciCopiaCartellaLibroSuDiscoRimovibile(sCartellaDaCopiareSuDisco)     ' Qui lo eseguo una volta sola per vedere se esiste l'audiolibro e la chiavetta
                    End If
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Rewrites the account file from scratch. Any existing file is deleted and a new one created,
    ''' then the EncryptString results for email and password are written in that order.
    ''' LoadAccountSettingsFeltre reads them back in the same order. Returns False on any I/O error,
    ''' closing the writer if it was opened.
    ''' </summary>
    Private Function SaveAccountSettingsFeltre(ByVal sEmail As String, ByVal sPassword As String, ByVal nomefile As String) As Boolean
        ' Uso Binary writer e reader perchè sono gli unici che salvano senza virgolette e con lunghezza definita
        Dim binWriter As System.IO.BinaryWriter
        binWriter = Nothing
        Try
            If IO.File.Exists(nomefile) = True Then IO.File.Delete(nomefile)

            ' CreateNew throws if the file exists, which the deletion just above prevents.
            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            binWriter = New BinaryWriter(fs)

            binWriter.Write(EncryptString(sEmail))
            binWriter.Write(EncryptString(sPassword))
            ' Closing the BinaryWriter also closes the FileStream under it, so the file is
            ' released before True is returned.
            binWriter.Close()

            Return True
        Catch ex As Exception
            If binWriter IsNot Nothing Then binWriter.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads two strings in the order SaveAccountSettingsFeltre wrote them and passes each through
    ''' DecryptString into the ByRef arguments. A missing file returns False without touching them.
    ''' A short or corrupt file throws inside the Try and returns False, though sEmail may already
    ''' be set if only the second read failed.
    ''' </summary>
    Private Function LoadAccountSettingsFeltre(ByRef sEmail As String, ByRef sPassword As String, nomefile As String) As Boolean
        ' Uso Binary writer e reader perchè sono gli unici che salvano senza virgolette e con lunghezza definita
        Dim binReader As System.IO.BinaryReader
        binReader = Nothing
        Try
            If IO.File.Exists(nomefile) = False Then
                Return False
            Else
                'Apro buffer di lettura
                Dim fs As New FileStream(nomefile, FileMode.Open, FileAccess.Read)
                ' The reader owns the FileStream, and closing it on either path releases the file.
                binReader = New BinaryReader(fs)

                sEmail = DecryptString(binReader.ReadString())
                sPassword = DecryptString(binReader.ReadString())

                binReader.Close()
                Return True
            End If
        Catch ex As Exception
            If binReader IsNot Nothing Then binReader.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks the form as closing, so Shown and the menu routine stop instead of starting a new
    ''' session.
    ''' </summary>
    Private Sub LibroParlatoFeltre_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        bStoUscendo = True
    End Sub


    ''' <summary>
    ''' Extracts author and title from an HTML-style metadata file read as Windows-1252 text. It
    ''' searches for the exact forms &lt;meta name="dc:creator" content=" and &lt;meta
    ''' name="dc:title" content=" and takes the text up to the next double quote. Returns author and
    ''' title joined by a space, for example "Autore Titolo", or an empty string when the file is
    ''' missing, either tag is absent, or either value is empty. Attribute order, spacing and quote
    ''' style must match exactly.
    ''' </summary>
    Private Function GetAuthorAndTitleFromNCCFile(ByVal snomefile As String) As String
        Dim sRisult As String = ""
        If IO.File.Exists(snomefile) = False Then
            Return sRisult
        End If
        Dim sAutore As String = ""
        Dim sTitolo As String = ""
        Dim sNomeMeta As String = ""
        Dim pos As Integer = 0
        Dim sr As New IO.StreamReader(snomefile, Encoding.GetEncoding(1252))
        Dim sTestoTrovato As String = ""
        ' The whole file is read at once and the reader closed before searching, so the file is
        ' not held open during parsing.
        sTestoTrovato = sr.ReadToEnd()
        sr.Close()
        'Trovo autore
        sNomeMeta = "<meta name=" & Chr(34) & "dc:creator" & Chr(34) & " content=" & Chr(34)
        Dim i As Integer = 0
        i = sTestoTrovato.IndexOf(sNomeMeta)
        If i >= 0 Then
            sAutore = sTestoTrovato.Substring(i + sNomeMeta.Length)
            ' pos is the closing quote, since the search string already includes the opening one;
            ' the value is the text between them.
            pos = sAutore.IndexOf(Chr(34))
            sAutore = sAutore.Substring(0, pos)
        Else
            Return sRisult
        End If

        'Trovo titolo
        sNomeMeta = "<meta name=" & Chr(34) & "dc:title" & Chr(34) & " content=" & Chr(34)
        i = sTestoTrovato.IndexOf(sNomeMeta)
        If i >= 0 Then
            sTitolo = sTestoTrovato.Substring(i + sNomeMeta.Length)
            pos = sTitolo.IndexOf(Chr(34))
            sTitolo = sTitolo.Substring(0, pos)
        Else
            Return sRisult
        End If

        'Combino il risultato
        If sAutore <> "" And sTitolo <> "" Then
            ' Both parts must be non-empty, otherwise the result is an empty string rather than a
            ' half name.
            sRisult = sAutore & " " & sTitolo
        Else
            sRisult = ""
        End If

        Return sRisult
    End Function

    ''' <summary>
    ''' Loads the URL in the embedded WebBrowser and returns the page's rendered body text. It pumps
    ''' messages with DoEvents until the document reports Complete and the control is not busy, and
    ''' gives up after more than 59 timer ticks, about one minute, returning an empty string. Any
    ''' exception, such as a missing document body, also gives an empty string, so callers see a
    ''' timeout and an empty page alike.
    ''' </summary>
    Private Function NavigateToUrl_AndReturnResultingString(s As String) As String
        Try
            Dim mymsg As New Messaggio
            '--- Faccio partire il timer
            wbLoadingTimer.Enabled = True
            ' The counter is reset just after the timer starts; the loop below only reads it,
            ' while timerTicks increments it.
            wbLoadingTimer.Start()
            elapsedSeconds = 0
            Dim esciSubito As Boolean = False
            '---

            caricamentoCompletato = False
            ' Navigate returns at once; the loading happens while the loop below pumps messages.
            WebBrowser1.Navigate(s)

            ' qui non attendo il termine  delle operazioni, ma il cambio di stato e se la pagina o qualche sua  risorsa sono ancora occupati. in questo modo la pagina e' completamente caricata
            While (WebBrowser1.ReadyState <> WebBrowserReadyState.Complete) Or WebBrowser1.IsBusy
                ' DoEvents lets the browser process its window messages on this UI thread; without
                ' it ReadyState could not advance while the loop runs.
                Application.DoEvents()
                ' The Elapsed handler increments this counter once per second, and the sixtieth
                ' increment ends the wait after the browser is stopped.
                If elapsedSeconds > 59 Then
                    WebBrowser1.Stop()
                    wbLoadingTimer.Stop()
                    wbLoadingTimer.Enabled = False
                    esciSubito = True
                    Exit While
                End If
            End While
            'Se è scattato il timeout esco senza effettuare alcuna elaborazione
            wbLoadingTimer.Stop()
            ' Disabled on both the normal and the timeout path, so no ticks accumulate between
            ' navigations.
            wbLoadingTimer.Enabled = False
            If esciSubito = True Then
                Return ""
            End If

            ' OuterText is the body's text without markup, which GetResults then splits into
            ' lines.
            Return WebBrowser1.Document.Body.OuterText
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Runs once per interval while the timer is enabled. Each call adds one second to the count
    ''' checked by the wait loop.
    ''' </summary>
    Private Sub timerTicks() Handles wbLoadingTimer.Elapsed
        elapsedSeconds = elapsedSeconds + 1
    End Sub


    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' DocumentCompleted fires for each frame as well. Comparing the sender's document URL with
        ' the event URL sets the flag only for the top-level page.
        If DirectCast(sender, WebBrowser).Document.Url.Equals(e.Url) Then
            caricamentoCompletato = True
        End If
    End Sub

    Private Function GetResults(ByVal sResultString As String) As RISULTATORICERCAAUDIOLIBRIGRATUITI()
        Try
            ' Passing vbCrLf where a Char separator is expected narrows it to the carriage return,
            ' so every piece after the first still starts with a line feed, which the Replace
            ' calls below remove.
            Dim results As String() = sResultString.Split(vbCrLf)
            Dim fileList As RISULTATORICERCAAUDIOLIBRIGRATUITI() = Nothing
            If results.Count = 0 Then Return Nothing
            Dim nLen As Integer = results.Length
            If nLen > 0 Then
                ' The Mod test is the only shape check. For example 10 lines give 9 after the
                ' header, which is not a multiple of 4, so the whole list is rejected.
                If (nLen - 1) Mod 4 = 0 Then
                    ' The / operator yields a Double, but the Mod test above guarantees a whole
                    ' number, so nothing is lost when it is stored in an Integer.
                    Dim k As Integer = (nLen - 1) / 4
                    Dim myBook As RISULTATORICERCAAUDIOLIBRIGRATUITI
                    Dim idx As Integer = 1
                    For i As Integer = 0 To k - 1

                        ' idx reaches at most 4k, which equals nLen minus 1, so once the Mod test
                        ' passes these bounds checks always succeed and the Return Nothing
                        ' branches are not taken.
                        results(idx) = results(idx).Replace(vbLf, "") : results(idx) = results(idx).Replace(vbCrLf, "")
                        If idx < nLen Then
                            myBook.sAutore = results(idx) : idx += 1
                        Else
                            Return Nothing
                        End If

                        results(idx) = results(idx).Replace(vbLf, "") : results(idx) = results(idx).Replace(vbCrLf, "")
                        If idx < nLen Then
                            myBook.sTitolo = results(idx) : idx += 1
                        Else
                            Return Nothing
                        End If

                        results(idx) = results(idx).Replace(vbLf, "") : results(idx) = results(idx).Replace(vbCrLf, "")
                        If idx < nLen Then
                            myBook.sLinkPerDownload = results(idx) : idx += 1
                        Else
                            Return Nothing
                        End If

                        results(idx) = results(idx).Replace(vbLf, "") : results(idx) = results(idx).Replace(vbCrLf, "")
                        If idx < nLen Then
                            myBook.sMateria = results(idx) : idx += 1
                        Else
                            Return Nothing
                        End If

                        ' fileList grows by one slot per book. myBook is a structure, so each
                        ' assignment stores a copy, and reusing the variable across iterations
                        ' keeps earlier entries intact.
                        ReDim Preserve fileList(i)
                        fileList(i) = myBook
                    Next
                    ' Prima di ritornare la lista la ordino. Ordino per Autore e titolo
                    If fileList IsNot Nothing Then Array.Sort(fileList, New CILPAudioLibriCompare)
                    ' With only the header line, k is 0 and fileList stays Nothing, which the
                    ' caller reports as an error in the list.
                    Return fileList
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Free audiobook flow. The global gsEmail is used when set; otherwise an email is asked for,
    ''' validated, stored in gsEmail and saved with the user's name. The remote list is fetched
    ''' through the browser, parsed by GetResults and shown as a menu, and each chosen book can be
    ''' downloaded, unzipped and renamed. Downloads are recorded in a log file named after the
    ''' email, which is uploaded after each one. Any unexpected exception ends the flow with a
    ''' generic error message.
    ''' </summary>
    Private Sub AudioLibriGratis()
        Dim mymsg As New Messaggio
        Dim EmailGratis As String = ""
        Dim testo_iniziale As String
        Dim lista_gratis_file As String
        Try
            If gsEmail = "" Then
                While (True)
                    EmailGratis = ""
                    Dim wnds As New WinlucyRichiediStringa(gsMsg_InserisciEmail, EmailGratis, WinlucyRichiediStringa.InputType.Email)
                    wnds.ShowDialog()
                    If wnds.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        Dim sn As New SiNo
                        sn.sLabel = gsMsg_Annullare
                        sn.escape = False
                        sn.ShowDialog()
                        If sn.sResult = gsMsg_Si Then
                            Exit Sub
                        End If
                    Else
                        EmailGratis = wnds.Value
                        If EmailGratis = "" Then
                            mymsg.sLabel = gsMsg_DatoObbligat : mymsg.ShowDialog()
                        Else
                            If EmailValidation(EmailGratis) = False Then
                                mymsg.sLabel = gsMsg_EmailSpazio & EmailGratis & gsMsg_SpazioNonValida : mymsg.ShowDialog()
                            Else
                                'Memorizzo l'email e il nome se già inseriti
                                gsEmail = EmailGratis
                                ' Saves the user's name, surname and the new email, so later runs
                                ' find gsEmail set and skip this prompt.
                                SaveNomeCognome(gsNomeUtente, gsCognomeUtente, gsEmail, NOMEFILE_NOME_UTENTE)
                                Exit While
                            End If
                        End If
                    End If
                End While
            Else
                EmailGratis = gsEmail
            End If

            ' Per-user log path in the default audiobook folder, made of the email followed by
            ' ".txt".
            lista_gratis_file = Path.Combine(CARTELLA_AUDIOLIBRI_DEFAULT, EmailGratis)
            lista_gratis_file += ".txt"

            'Scarico i file con gli audiolibri gratuiti
            testo_iniziale = "Ricerca audiolibri gratuiti, attendere..."
            MessaggioTesto.Text = testo_iniziale : Braille.BrailleOutString(testo_iniziale, testo_iniziale.Length, False, 0, -1, -1) : Speech.SayString(testo_iniziale, 0)
            System.Windows.Forms.Application.DoEvents()

            File.DeleteTemporaryInternetFiles()
            Dim sPathRemoto As String = "https://lnx.libroparlato.eu/riepilogo/winlucy.txt"
            ' An empty reply, from a timeout or an error, ends the flow with the no-audiobooks
            ' message.
            Dim sBuffer As String = NavigateToUrl_AndReturnResultingString(sPathRemoto)
            If sBuffer = "" Then
                mymsg.sLabel = "Nessun audiolibro gratuito trovato. Premi invio" : mymsg.ShowDialog() : Exit Sub
            End If
            Dim listaFiles As RISULTATORICERCAAUDIOLIBRIGRATUITI() = Nothing
            ' Nothing from GetResults means the text did not have the expected
            ' header-plus-groups-of-four shape.
            listaFiles = GetResults(sBuffer)
            If listaFiles Is Nothing Then
                mymsg.sLabel = "Errore nell'elenco audiolibri gratuiti. Premi invio" : mymsg.ShowDialog() : Exit Sub
            End If

            Dim sLibro As String = ""
            Dim sel As New SelezionaStringaInLista
            sel.sLabel = "Seleziona libro"
            Dim sLibroCorrente As String = ""
            Dim aLink() As String = Nothing
            Dim aNomeFile() As String = Nothing
            Dim index As Integer = 0
            ' Menu text, link and file name base are stored at the same index. The file name base
            ' is author and title separated by a space, while the menu line adds periods and the
            ' subject.
            For Each sApp As RISULTATORICERCAAUDIOLIBRIGRATUITI In listaFiles
                sLibroCorrente = ""
                If sApp.sAutore <> "" Then sLibroCorrente = sApp.sAutore & "."
                If sApp.sTitolo <> "" Then sLibroCorrente &= " " & sApp.sTitolo & "."
                If sApp.sMateria <> "" Then sLibroCorrente &= " " & sApp.sMateria
                ReDim Preserve sel.stringhe(index)
                ReDim Preserve aLink(index)
                ReDim Preserve aNomeFile(index)
                sel.stringhe(index) = sLibroCorrente
                aLink(index) = sApp.sLinkPerDownload
                aNomeFile(index) = sApp.sAutore & " " & sApp.sTitolo
                index += 1
            Next
            Dim currLibraryIndex As Integer = -1
            While (True)
                If currLibraryIndex <> -1 Then sel.iElemToSelect = currLibraryIndex
                sel.ShowDialog()
                If sel.escape = True Then
                    Exit Sub
                Else
                    currLibraryIndex = sel.iResult
                    ' The chosen file name base goes through ReplaceWrongCharsOnFileName before it
                    ' becomes part of a local path.
                    sLibro = aNomeFile(currLibraryIndex)
                    File.ReplaceWrongCharsOnFileName(sLibro)
                    Dim sLink As String = aLink(currLibraryIndex)
                    'Nome della cartella creata dall'estrazione dello zip remoto
                    Dim sCartellaLibro As String = Path.GetFileName(sLink)
                    ' Strips the extension from the link's file name for the six letter-case
                    ' spellings of .zip listed here; for example book01.Zip gives book01.
                    sCartellaLibro = sCartellaLibro.Replace(".zip", "")
                    sCartellaLibro = sCartellaLibro.Replace(".ZIP", "")
                    sCartellaLibro = sCartellaLibro.Replace(".Zip", "")
                    sCartellaLibro = sCartellaLibro.Replace(".ZIp", "")
                    sCartellaLibro = sCartellaLibro.Replace(".zIp", "")
                    sCartellaLibro = sCartellaLibro.Replace(".zIP", "")
                    ' Full path where that folder is looked for after unzipping, so it can be
                    ' renamed to the book name.
                    Dim sPathCartellaLibro As String = Path.Combine(CARTELLA_AUDIOLIBRI_DEFAULT, sCartellaLibro)

                    ' escape is True, and any answer other than Yes returns to the book list.
                    Dim sn As New SiNo
                    sn.sLabel = "Vuoi scaricare " & sLibro & "?"
                    sn.escape = True
                    sn.ShowDialog()
                    If sn.sResult = gsMsg_Si Then
                        Dim wfdvh As New FileDownloadViaHttp
                        Dim sPathHttp As String = sLink : wfdvh.sNomeFileCompletodiPathHttp = sPathHttp
                        ' Remote and local paths are both written to the shared log before the
                        ' download starts.
                        Common.Log("Nome libro remoto: " & sPathHttp)

                        sLibro = sLibro & ".zip"
                        Dim sPathLocale As String = Path.Combine(CARTELLA_AUDIOLIBRI_DEFAULT, sLibro)
                        Common.Log("Nome libro locale: " & sPathLocale)
                        wfdvh.sNomeFileCompletodiPathLocale = sPathLocale
                        Try
                            ' An exception from the download dialog shows the download error and
                            ' returns to the book list.
                            wfdvh.ShowDialog()
                        Catch ex As Exception
                            mymsg.sLabel = gsMsg_ErroreDownload : mymsg.ShowDialog()
                            Continue While
                        End Try
                        If IO.File.Exists(sPathLocale) Then
                            If Path.GetExtension(sPathLocale).ToLower <> ".zip" Then Exit Sub
                            Dim Winzip As New FileUnzip
                            Winzip.sNomeFileZIPCompletodiPathLocale = sPathLocale : Winzip.ShowDialog()
                            'Richiamo cartella audiolibro creata
                            Dim sRisult As String = Path.GetFileName(sPathLocale)
                            ' The new folder name is the local zip's file name without extension,
                            ' that is author and title after character replacement.
                            sRisult = sRisult.Replace(".zip", "")
                            sRisult = sRisult.Replace(".ZIP", "")
                            sRisult = sRisult.Replace(".Zip", "")
                            sRisult = sRisult.Replace(".ZIp", "")
                            sRisult = sRisult.Replace(".zIp", "")
                            sRisult = sRisult.Replace(".zIP", "")

                            ' When the folder named after the link exists, it is renamed to the
                            ' author-and-title name; RenameDirectory takes only the new name, not
                            ' a path. An error such as an existing folder with that name reaches
                            ' the outer Catch and ends the flow.
                            If Directory.Exists(sPathCartellaLibro) = True Then
                                My.Computer.FileSystem.RenameDirectory(sPathCartellaLibro, sRisult)
                            End If

                            Try
                                'Scrivi nomi all'interno del file.
                                Dim swListaGratis As System.IO.StreamWriter = Nothing
                                ' The first download creates the log with a header line of name,
                                ' surname and email; later downloads append to the existing file.
                                If Not IO.File.Exists(lista_gratis_file) Then
                                    Try
                                        swListaGratis = New StreamWriter(lista_gratis_file, False)
                                        swListaGratis.WriteLine(gsNomeUtente & " " & gsCognomeUtente & " " & gsEmail)
                                    Catch exx As Exception
                                    End Try
                                Else
                                    Try
                                        swListaGratis = New StreamWriter(lista_gratis_file, True)
                                    Catch exy As Exception
                                    End Try
                                End If

                                ' Adds the downloaded file name, ".zip" included, as one line
                                ' after the header and any earlier entries.
                                If swListaGratis IsNot Nothing Then swListaGratis.WriteLine(sLibro)
                                swListaGratis.Close()

                                'Carica il file inviando il file e l'utente proprietario
                                UploadFileUtenteAudiolibroGratuitoScaricato(lista_gratis_file)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            mymsg.sLabel = gsErroreElaborazioneDati : mymsg.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Percent-encodes a query value with Uri.EscapeDataString and maps Nothing to an empty string.
    ''' For example "a b&amp;c" becomes "a%20b%26c", so spaces and ampersands cannot break the
    ''' query.
    ''' </summary>
    Private Shared Function CodificaParametro(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return Uri.EscapeDataString(s)
    End Function

    ''' <summary>
    ''' Sends the login as query parameters on a POST with no body and deserializes the JSON reply.
    ''' First each quoted key is rewritten to its underscore form so JavaScriptSerializer can match
    ''' the MyRispostaLogin properties. Any exception, from the network, an HTTP error status or
    ''' parsing, returns Nothing.
    ''' </summary>
    Private Function RichiestaLogin(ByVal sNome As String, ByVal sPassword As String) As MyRispostaLogin
        Dim ris_login As New MyRispostaLogin
        Try
            ' ServicePointManager is process-wide, so TLS 1.2 stays in force for later requests
            ' such as RichiestaSearch. RichiestaRegister and RichiestaCambioPassword do not set it
            ' themselves.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim url As String = "https://www.libroparlato.org/wp-json/cilp/webservice?function=login&data[credenziali][email]=" & CodificaParametro(sNome) & "&data[credenziali][password]=" & CodificaParametro(sPassword)
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)
            request.Method = "POST"

            ' GetResponse throws a WebException for HTTP error statuses, which the Catch turns
            ' into Nothing.
            Dim objResp As System.Net.HttpWebResponse = request.GetResponse
            Dim objStream As IO.Stream = objResp.GetResponseStream()
            Dim objSReader As New IO.StreamReader(objStream)
            Dim sJson As String = objSReader.ReadToEnd
            objSReader.Close()
            objStream.Close()
            objResp.Close()

            ' Keys are matched with their quotes, so only whole quoted strings change and the
            ' order of these replacements does not matter.
            sJson = sJson.Replace("""status""", """_status""")
            sJson = sJson.Replace("""function""", """_function""")
            sJson = sJson.Replace("""request""", """_request""")
            sJson = sJson.Replace("""data""", """_data""")
            sJson = sJson.Replace("""credenziali""", """_credenziali""")
            sJson = sJson.Replace("""token""", """_token""")
            sJson = sJson.Replace("""email""", """_email""")
            sJson = sJson.Replace("""password""", """_password""")
            sJson = sJson.Replace("""error""", """_error""")
            ' JavaScriptSerializer fills the nested MyDataLogin and MyData objects from the
            ' renamed request and data objects.
            Dim oSerial As New System.Web.Script.Serialization.JavaScriptSerializer
            ris_login = oSerial.Deserialize(Of MyRispostaLogin)(sJson)
            Return ris_login
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds a search query with email, password and token plus only the non-empty filters, posts
    ''' it and deserializes the book list. Each filter has apostrophes backslash-escaped before
    ''' percent-encoding, so l'isola is sent as the encoded form of l\'isola. Book keys in the reply
    ''' are renamed to their underscore forms so MyBookResult is filled. Returns Nothing on any
    ''' exception.
    ''' </summary>
    Private Function RichiestaSearch(ByVal sNome As String, ByVal sPassword As String, ByVal sToken As String, ByVal sTitolo As String, ByVal sAutore As String, Optional ByVal sMateria As String = "", Optional ByVal sLingua As String = "", Optional ByVal sDonatore As String = "") As MyRispostaSearch
        Dim mySearchResult As New MyRispostaSearch
        Try
            Dim url As String = "https://libroparlato.org/wp-json/cilp/webservice?function=search&data[credenziali][email]=" & CodificaParametro(sNome) & "&data[credenziali][password]=" & CodificaParametro(sPassword) & "&data[credenziali][token]=" & CodificaParametro(sToken)
            If sTitolo <> "" Then
                sTitolo = sTitolo.Replace("'", "\'")
                url &= "&data[titolo]=" & CodificaParametro(sTitolo)
            End If
            If sAutore <> "" Then
                sAutore = sAutore.Replace("'", "\'")
                url &= "&data[autore]=" & CodificaParametro(sAutore)
            End If
            If sMateria <> "" Then
                sMateria = sMateria.Replace("'", "\'")
                url &= "&data[materia]=" & CodificaParametro(sMateria)
            End If
            If sLingua <> "" Then
                sLingua = sLingua.Replace("'", "\'")
                url &= "&data[lingua]=" & CodificaParametro(sLingua)
            End If
            If sDonatore <> "" Then
                sDonatore = sDonatore.Replace("'", "\'")
                url &= "&data[donatore]=" & CodificaParametro(sDonatore)
            End If

            'Creo la request con i dati sopra codificati
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            ' Same POST-with-query-string pattern as the login; the request body stays empty.
            request.Method = "POST"

            Dim objResp As System.Net.HttpWebResponse = request.GetResponse

            Dim objStream As IO.Stream = objResp.GetResponseStream()
            Dim objSReader As New IO.StreamReader(objStream)
            Dim sJson As String = objSReader.ReadToEnd
            objSReader.Close()
            objStream.Close()
            objResp.Close()
            sJson = sJson.Replace("""status""", """_status""")
            sJson = sJson.Replace("""function""", """_function""")
            sJson = sJson.Replace("""request""", """_request""")
            sJson = sJson.Replace("""data""", """_data""")
            sJson = sJson.Replace("""credenziali""", """_credenziali""")
            sJson = sJson.Replace("""token""", """_token""")
            sJson = sJson.Replace("""email""", """_email""")
            sJson = sJson.Replace("""password""", """_password""")
            sJson = sJson.Replace("""error""", """_error""")
            ' Book keys are renamed so each one matches a MyBookResult property, for example
            ' "dimensione" to "_dimensione".
            sJson = sJson.Replace("""titolo""", """_titolo""")
            sJson = sJson.Replace("""autore""", """_autore""")
            sJson = sJson.Replace("""materia""", """_materia""")
            sJson = sJson.Replace("""lingua""", """_lingua""")
            sJson = sJson.Replace("""donatore""", """_donatore""")
            sJson = sJson.Replace("""link""", """_link""")
            sJson = sJson.Replace("""descrizione""", """_descrizione""")
            sJson = sJson.Replace("""dimensione""", """_dimensione""")

            ' Deserializes into MyRispostaSearch, whose _data list collects one MyBookResult per
            ' array element.
            Dim oSerial As New System.Web.Script.Serialization.JavaScriptSerializer
            mySearchResult = oSerial.Deserialize(Of MyRispostaSearch)(sJson)
            Return mySearchResult
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends the current credentials, token and the new password twice, as the new and the
    ''' confirmation value, and deserializes the reply into MyRispostaCambioPassword. No Method is
    ''' set, so the request uses the WebRequest default, which for HTTP is GET. Returns Nothing on
    ''' any exception.
    ''' </summary>
    Private Function RichiestaCambioPassword(ByVal sNome As String, ByVal sPassword As String, ByVal sToken As String, ByVal sNuovaPassword As String) As MyRispostaCambioPassword
        Dim ris_cambio_password As New MyRispostaCambioPassword
        Try
            Dim url As String = "https://libroparlato.org/wp-json/cilp/webservice/?function=search&data[credenziali][email]=" & CodificaParametro(sNome) & "&data[credenziali][password]=" & CodificaParametro(sPassword) & "&data[credenziali][token]=" & CodificaParametro(sToken) & "&data[nuova_password]=" & CodificaParametro(sNuovaPassword) & "&data[conferma_password]=" & CodificaParametro(sNuovaPassword)
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)
            Dim objResp As System.Net.HttpWebResponse = request.GetResponse
            Dim objStream As IO.Stream = objResp.GetResponseStream()
            Dim objSReader As New IO.StreamReader(objStream)
            Dim sJson As String = objSReader.ReadToEnd
            objSReader.Close()
            objStream.Close()
            objResp.Close()

            sJson = sJson.Replace("""status""", """_status""")
            sJson = sJson.Replace("""function""", """_function""")
            sJson = sJson.Replace("""request""", """_request""")
            sJson = sJson.Replace("""data""", """_data""")
            sJson = sJson.Replace("""credenziali""", """_credenziali""")
            sJson = sJson.Replace("""token""", """_token""")
            sJson = sJson.Replace("""email""", """_email""")
            sJson = sJson.Replace("""password""", """_password""")
            sJson = sJson.Replace("""error""", """_error""")
            Dim oSerial As New System.Web.Script.Serialization.JavaScriptSerializer
            ris_cambio_password = oSerial.Deserialize(Of MyRispostaCambioPassword)(sJson)
            Return ris_cambio_password
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns the registration into a query string under data[0][...]. Type, name, surname, email
    ''' and password are always sent, with email and password repeated as their confirmations, and
    ''' every other field only when non-empty. The request uses the default method, and the reply
    ''' keys are renamed to the underscore properties of MyRispostaRegister and MyDataRegister.
    ''' Returns Nothing on any exception.
    ''' </summary>
    Private Function RichiestaRegister(ByRef p As DATI_PERSONA_RICHIEDENTE_SERVIZIO_FELTRE) As MyRispostaRegister
        Dim ris_register As New MyRispostaRegister
        Try
            Dim url As String = "https://libroparlato.org/wp-json/cilp/webservice/?function=register&data[0][tipologia]=" & CodificaParametro(p.sTipologia) & "&data[0][nome]=" & CodificaParametro(p.sNome) & "&data[0][cognome]=" & CodificaParametro(p.sCognome) & "&data[0][email]=" & CodificaParametro(p.sEmail) & "&data[0][conferma_email]=" & CodificaParametro(p.sEmail) & "&data[0][password]=" & CodificaParametro(p.sPassword) & "&data[0][conferma_password]=" & CodificaParametro(p.sPassword)
            If p.sPrefisso <> "" Then url = url & "&data[0][prefisso]=" & CodificaParametro(p.sPrefisso)
            If p.sCodiceFiscale <> "" Then url = url & "&data[0][codice_fiscale]=" & CodificaParametro(p.sCodiceFiscale)
            If p.sComuneNascita <> "" Then url = url & "&data[0][nascita_luogo]=" & CodificaParametro(p.sComuneNascita)
            If p.sProvinciaNascita <> "" Then url = url & "&data[0][nascita_provincia]=" & CodificaParametro(p.sProvinciaNascita)
            If p.sGiornoNascita <> "" Then url = url & "&data[0][nascita_giorno]=" & CodificaParametro(p.sGiornoNascita)
            If p.sMeseNascita <> "" Then url = url & "&data[0][nascita_mese]=" & CodificaParametro(p.sMeseNascita)
            If p.sAnnoNascita <> "" Then url = url & "&data[0][nascita_anno]=" & CodificaParametro(p.sAnnoNascita)
            If p.sIndirizzoResidenza <> "" Then url = url & "&data[0][residenza_indirizzo]=" & CodificaParametro(p.sIndirizzoResidenza)
            If p.sComuneResidenza <> "" Then url = url & "&data[0][residenza_citta]=" & CodificaParametro(p.sComuneResidenza)
            If p.sProvinciaResidenza <> "" Then url = url & "&data[0][residenza_provincia]=" & CodificaParametro(p.sProvinciaResidenza)
            If p.sRegioneResidenza <> "" Then url = url & "&data[0][residenza_regione]=" & CodificaParametro(p.sRegioneResidenza)
            If p.sStatoResidenza <> "" Then url = url & "&data[0][residenza_stato]=" & CodificaParametro(p.sStatoResidenza)
            If p.sCapResidenza <> "" Then url = url & "&data[0][residenza_cap]=" & CodificaParametro(p.sCapResidenza)
            ' The tipology code "0" for Permanente is non-empty, so it is sent.
            If p.sInvaliditaTipo <> "" Then url = url & "&data[0][invalidita_tipo]=" & CodificaParametro(p.sInvaliditaTipo)
            If p.sInvaliditaDettagli <> "" Then url = url & "&data[0][invalidita_dettagli]=" & CodificaParametro(p.sInvaliditaDettagli)
            If p.sInvaliditaTipoDisabilita <> "" Then url = url & "&data[0][invalidita_tipo_disabilita]=" & CodificaParametro(p.sInvaliditaTipoDisabilita)
            If p.sInQualitaDi <> "" Then url = url & "&data[0][in_qualita_di]=" & CodificaParametro(p.sInQualitaDi)
            If p.sEnte <> "" Then url = url & "&data[0][ente]=" & CodificaParametro(p.sEnte)
            If p.sNomeMinore <> "" Then url = url & "&data[0][nome_minore]=" & CodificaParametro(p.sNomeMinore)
            If p.sCognomeMinore <> "" Then url = url & "&data[0][cognome_minore]=" & CodificaParametro(p.sCognomeMinore)
            ' Minor date parts are also skipped when "0", the value an unasked minor date becomes;
            ' And evaluates both tests.
            If p.sGiornoNascitaMinore <> "" And p.sGiornoNascitaMinore <> "0" Then url = url & "&data[0][nascita_minore_giorno]=" & CodificaParametro(p.sGiornoNascitaMinore)
            If p.sMeseNascitaMinore <> "" And p.sMeseNascitaMinore <> "0" Then url = url & "&data[0][nascita_minore_mese]=" & CodificaParametro(p.sMeseNascitaMinore)
            If p.sAnnoNascitaMinore <> "" And p.sAnnoNascitaMinore <> "0" Then url = url & "&data[0][nascita_minore_anno]=" & CodificaParametro(p.sAnnoNascitaMinore)
            If p.sComuneNascitaMinore <> "" Then url = url & "&data[0][nascita_luogo_minore]=" & CodificaParametro(p.sComuneNascitaMinore)
            If p.sProvinciaNascitaMinore <> "" Then url = url & "&data[0][nascita_provincia_minore]=" & CodificaParametro(p.sProvinciaNascitaMinore)
            If p.sIndirizzoResidenzaMinore <> "" Then url = url & "&data[0][residenza_indirizzo_minore]=" & CodificaParametro(p.sIndirizzoResidenzaMinore)
            If p.sComuneResidenzaMinore <> "" Then url = url & "&data[0][residenza_citta_minore]=" & CodificaParametro(p.sComuneResidenzaMinore)
            If p.sProvinciaResidenzaMinore <> "" Then url = url & "&data[0][residenza_provincia_minore]=" & CodificaParametro(p.sProvinciaResidenzaMinore)
            If p.sCapResidenzaMinore <> "" Then url = url & "&data[0][residenza_cap_minore]=" & CodificaParametro(p.sCapResidenzaMinore)
            If p.sTelefono <> "" Then url = url & "&data[0][telefono]=" & CodificaParametro(p.sTelefono)
            If p.sTelefonoUfficio <> "" Then url = url & "&data[0][telefono_ufficio]=" & CodificaParametro(p.sTelefonoUfficio)
            If p.sCellulare <> "" Then url = url & "&data[0][cellulare]=" & CodificaParametro(p.sCellulare)

            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

            Dim objResp As System.Net.HttpWebResponse = request.GetResponse
            Dim objStream As IO.Stream = objResp.GetResponseStream()
            Dim objSReader As New IO.StreamReader(objStream)
            Dim sJson As String = objSReader.ReadToEnd
            objSReader.Close()
            objStream.Close()
            objResp.Close()
            sJson = sJson.Replace("""status""", """_status""")
            sJson = sJson.Replace("""function""", """_function""")
            sJson = sJson.Replace("""request""", """_request""")
            sJson = sJson.Replace("""data""", """_data""")
            sJson = sJson.Replace("""credenziali""", """_credenziali""")
            sJson = sJson.Replace("""token""", """_token""")
            sJson = sJson.Replace("""email""", """_email""")
            sJson = sJson.Replace("""password""", """_password""")
            sJson = sJson.Replace("""error""", """_error""")

            ' Keys are matched with their quotes, so "nome" does not touch "nome_minore" and
            ' "telefono" does not touch "telefono_ufficio".
            sJson = sJson.Replace("""tipologia""", """_tipologia""")
            sJson = sJson.Replace("""prefisso""", """_prefisso""")
            sJson = sJson.Replace("""nome""", """_nome""")
            sJson = sJson.Replace("""cognome""", """_cognome""")
            sJson = sJson.Replace("""conferma_email""", """_conferma_email""")
            sJson = sJson.Replace("""conferma_password""", """_conferma_password""")
            sJson = sJson.Replace("""codice_fiscale""", """_codice_fiscale""")
            sJson = sJson.Replace("""nascita_luogo""", """_nascita_luogo""")
            sJson = sJson.Replace("""nascita_provincia""", """_nascita_provincia""")
            sJson = sJson.Replace("""nascita_giorno""", """_nascita_giorno""")
            sJson = sJson.Replace("""nascita_mese""", """_nascita_mese""")
            sJson = sJson.Replace("""nascita_anno""", """_nascita_anno""")
            sJson = sJson.Replace("""residenza_indirizzo""", """_residenza_indirizzo""")
            sJson = sJson.Replace("""residenza_citta""", """_residenza_citta""")
            sJson = sJson.Replace("""residenza_provincia""", """_residenza_provincia""")
            sJson = sJson.Replace("""residenza_regione""", """_residenza_regione""")
            sJson = sJson.Replace("""residenza_stato""", """_residenza_stato""")
            sJson = sJson.Replace("""residenza_cap""", """_residenza_cap""")
            sJson = sJson.Replace("""telefono""", """_telefono""")
            sJson = sJson.Replace("""telefono_ufficio""", """_telefono_ufficio""")
            sJson = sJson.Replace("""cellulare""", """_cellulare""")

            sJson = sJson.Replace("""invalidita_tipo_disabilita""", """_invalidita_tipo_disabilita""")
            sJson = sJson.Replace("""invalidita_dettagli""", """_invalidita_dettagli""")
            sJson = sJson.Replace("""invalidita_tipo""", """_invalidita_tipo""")
            sJson = sJson.Replace("""in_qualita_di""", """_in_qualita_di""")
            sJson = sJson.Replace("""ente""", """_ente""")

            sJson = sJson.Replace("""nome_minore""", """_nome_minore""")
            sJson = sJson.Replace("""cognome_minore""", """_cognome_minore""")
            sJson = sJson.Replace("""nascita_minore_giorno""", """_nascita_minore_giorno""")
            sJson = sJson.Replace("""nascita_minore_mese""", """_nascita_minore_mese""")
            sJson = sJson.Replace("""nascita_minore_anno""", """_nascita_minore_anno""")
            sJson = sJson.Replace("""nascita_luogo_minore""", """_nascita_luogo_minore""")
            sJson = sJson.Replace("""nascita_provincia_minore""", """_nascita_provincia_minore""")
            sJson = sJson.Replace("""residenza_indirizzo_minore""", """_residenza_indirizzo_minore""")
            sJson = sJson.Replace("""residenza_citta_minore""", """_residenza_citta_minore""")
            sJson = sJson.Replace("""residenza_provincia_minore""", """_residenza_provincia_minore""")
            sJson = sJson.Replace("""residenza_cap_minore""", """_residenza_cap_minore""")

            ' Deserializes into MyRispostaRegister; the caller reads only _status and _error.
            Dim oSerial As New System.Web.Script.Serialization.JavaScriptSerializer
            ris_register = oSerial.Deserialize(Of MyRispostaRegister)(sJson)
            Return ris_register
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Offers each ready removable drive in turn and, on Yes, copies the book folder's top-level
    ''' files into a folder of the same name on that drive. The total size of those files is
    ''' compared with the drive's free space first, and the copy is refused if it does not fit.
    ''' Existing files are overwritten only after confirmation. When no removable drive is ready,
    ''' Yes to the copy question shows the not-found message and the drives are checked again, so a
    ''' drive can be inserted in between.
    ''' </summary>
    Private Sub GestisciCopiaCartellaLibroSuDiscoRimovibile(ByVal sNomeCompletoCartellaLibro As String)
        Dim mymsg As New Messaggio
        Try
            Dim cf As Boolean = False
            ' The destination folder name is the last backslash-separated segment of the source
            ' path; for example C:\Libri\Autore Titolo gives Autore Titolo.
            Dim tmp() As String = sNomeCompletoCartellaLibro.Split("\")
            Dim DestinationParentFolder As String = tmp(tmp.Length - 1)
            'Ciclo fino a che non viene trovata una chiavetta o viene uscito.
            Do
                'Controllo che ci sia una chiavetta USB ad inserimento automatico
                Dim myDrives() As DriveInfo = DriveInfo.GetDrives()
                ' cf records that at least one removable drive was ready. If the user declines
                ' every such drive, the Do loop ends without asking again.
                For Each myDrive As DriveInfo In myDrives
                    If myDrive.IsReady = True AndAlso myDrive.DriveType = DriveType.Removable Then
                        cf = True
                        Dim s As New SiNo
                        s.sLabel = "Copiare " & DestinationParentFolder & " su " & myDrive.Name & " " & myDrive.VolumeLabel.ToString & "?"
                        s.ShowDialog()
                        ' Escape on any drive question ends the whole copy; No moves on to the
                        ' next drive.
                        If s.escape = True Then Exit Sub
                        If s.sResult = gsMsg_Si Then
                            ' Copio tutti i files della cartella e in quella in questione e della ricorsiva e li metto direttamente 
                            ' sul disco, creando cartelle della stessa struttura.
                            Dim sfilesDaCopiare As ReadOnlyCollection(Of String)
                            ' Only the folder's top-level files are collected, so subfolders and
                            ' their contents are not copied.
                            sfilesDaCopiare = FileIO.FileSystem.GetFiles(sNomeCompletoCartellaLibro, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                            Dim FilesDaCopiare() As String = Nothing
                            Dim i As Integer = 0
                            For Each currFile As String In sfilesDaCopiare
                                If IO.File.Exists(currFile) Then
                                    ReDim Preserve FilesDaCopiare(i)
                                    FilesDaCopiare(i) = currFile
                                    i += 1
                                End If
                            Next
                            'Ora ho la lista dei file da copiare. Controllo se sta dentro lo spazio disponibile. In caso non stia lo dico e termino la procedura.
                            'Calcolo lo spazio occupato.
                            Dim nDimensioneDaScrivere As Long = 0
                            ' Sums the lengths of the listed files. Files that would overwrite
                            ' existing ones on the drive are counted in full, with no credit for
                            ' the space they replace.
                            For k As Integer = 0 To FilesDaCopiare.Count - 1
                                Dim sFileCorrente As String = FilesDaCopiare(k)
                                If IO.File.Exists(sFileCorrente) Then
                                    Dim myFI As New FileInfo(sFileCorrente)
                                    nDimensioneDaScrivere += myFI.Length
                                End If
                            Next
                            If myDrive.TotalFreeSpace < nDimensioneDaScrivere Then
                                mymsg.sLabel = gsMsg_SpazioInsufficientePerLaCopiaSuDisco & myDrive.Name & " " & myDrive.VolumeLabel.ToString & gsMsg_SpazioPremiInvio
                                mymsg.ShowDialog()
                                Exit Sub
                            End If
                            'Lo spazio c'è. Copio i file in ordine. 
                            Dim contaElementi As Integer = 0
                            ' Files are copied in the listed order, and the count includes only
                            ' files actually copied.
                            For k As Integer = 0 To FilesDaCopiare.Count - 1
                                Dim CurrPath As String = FilesDaCopiare(k)
                                ' The destination is drive root, folder name, file name; for
                                ' example E:\ with Autore Titolo and cap01.mp3 gives E:\Autore
                                ' Titolo\cap01.mp3.
                                Dim DestinationPath As String = Path.Combine(myDrive.Name, DestinationParentFolder)
                                DestinationPath = Path.Combine(DestinationPath, Path.GetFileName(CurrPath))
                                If IO.File.Exists(CurrPath) Then
                                    If IO.File.Exists(DestinationPath) Then
                                        Dim sNO As New SiNo
                                        sNO.sLabel = gsMsg_FileSpazio & Path.GetFileName(DestinationPath) & gsMsg_SpazioGiaEsistenteSovrascrivere
                                        sNO.defaultOption = True
                                        sNO.ShowDialog()
                                        ' Escape on an overwrite question stops the copy at that
                                        ' point and leaves earlier files on the drive; No skips
                                        ' only this file.
                                        If sNO.escape = True Then
                                            Exit Sub
                                        End If
                                        If sNO.sResult = gsMsg_Si Then
                                            MessaggioTesto.Visible = True
                                            MessaggioTesto.Text = gsMsg_CopiaFileSpazio & Path.GetFileName(DestinationPath) & gsMsg_SpazioInCorsoAttendere
                                            ' The status is shown on the form and passed to
                                            ' Common.MessaggioBS, and DoEvents lets it paint
                                            ' before the blocking copy.
                                            Common.MessaggioBS(gsMsg_CopiaFileSpazio & Path.GetFileName(DestinationPath) & gsMsg_SpazioInCorsoAttendere, False)
                                            System.Windows.Forms.Application.DoEvents()
                                            My.Computer.FileSystem.CopyFile(FilesDaCopiare(k), DestinationPath, True)
                                            contaElementi = contaElementi + 1
                                        End If
                                    Else
                                        MessaggioTesto.Visible = True
                                        MessaggioTesto.Text = gsMsg_CopiaFileSpazio & Path.GetFileName(DestinationPath) & gsMsg_SpazioInCorsoAttendere
                                        Common.MessaggioBS(gsMsg_CopiaFileSpazio & Path.GetFileName(DestinationPath) & gsMsg_SpazioInCorsoAttendere, False)
                                        System.Windows.Forms.Application.DoEvents()
                                        My.Computer.FileSystem.CopyFile(FilesDaCopiare(k), DestinationPath, True)
                                        contaElementi = contaElementi + 1
                                    End If
                                End If
                            Next
                            MessaggioTesto.Visible = False
                            ' With nothing copied no summary is shown. Otherwise the singular or
                            ' plural message gives the count, for example 1 element or 12
                            ' elements.
                            If contaElementi = 0 Then
                                Exit Sub
                            ElseIf contaElementi = 1 Then
                                mymsg.sLabel = contaElementi.ToString & " " & gsMsg_Elemento & gsMsg_SpazioIncollato & gsMsg_SpazioPremiInvio
                            Else
                                mymsg.sLabel = contaElementi.ToString & " " & gsMsg_Elementi & gsMsg_SpazioIncollati & gsMsg_SpazioPremiInvio
                            End If
                            mymsg.ShowDialog()
                            Exit Sub
                        End If
                    End If
                Next
                ' A drive was offered and declined, so the routine ends without asking about
                ' inserting one.
                If cf = True Then Exit Do
                Dim s1 As New SiNo
                s1.sLabel = "Copiare " & DestinationParentFolder & " su un disco rimovibile?"
                s1.ShowDialog()
                ' Escape or No ends the routine; Yes shows the not-found message and the Do loop
                ' checks the drives again.
                If s1.escape = True Or s1.sResult = gsMsg_No Then Exit Sub
                If s1.sResult = gsMsg_Si Then mymsg.sLabel = gsMsg_ChiavettaNonTrovata : mymsg.ShowDialog() Else Exit Sub
            Loop While mymsg.escape = False
        Catch ex As Exception
            mymsg.sLabel = gsMsg_ErroreDuranteElaborazione : mymsg.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Uploads a file by FTP, in binary mode and under its own file name, to the server named in
    ''' My.Settings. The whole file is read into memory with one Read call, its length set as
    ''' ContentLength and the bytes written to the request stream. The response is then fetched to
    ''' complete the transfer. Returns True on success and False on any exception, closing whichever
    ''' streams are still open.
    ''' </summary>
    Public Function UploadFileUtenteAudiolibroGratuitoScaricato(ByVal nomeFile As String) As Boolean
        ' FTPSettings is shared state that is filled here before every upload; the server part of
        ' the address comes from My.Settings.
        FTPSettings.IP = "ftp://" & My.Settings.ServerFtpLibroParlato & "/" : FTPSettings.UserID = "YOUR_FTP_USER" : FTPSettings.Password = "YOUR_FTP_PASSWORD"
        Dim sReadStream As IO.Stream = Nothing
        Dim fs As System.IO.FileStream = Nothing
        Try
            Dim sTmpNomeFile As String = Path.GetFileName(nomeFile)
            ' The remote file name equals the local one, so each user's log file keeps its
            ' email-based name on the server.
            Dim serverUri As New System.Uri(FTPSettings.IP & sTmpNomeFile)
            Dim request As System.Net.FtpWebRequest = DirectCast(System.Net.FtpWebRequest.Create(serverUri), System.Net.FtpWebRequest)
            request.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            request.UseBinary = True
            request.Credentials = New System.Net.NetworkCredential(FTPSettings.UserID, FTPSettings.Password)

            'Lettura Write Stream
            fs = New System.IO.FileStream(nomeFile, System.IO.FileMode.Open)
            ' New Byte(n - 1) allocates n bytes, so the array matches the file length, and an
            ' empty file gives an empty array. A file beyond the Int32 range makes Convert.ToInt32
            ' throw, and the method returns False.
            Dim data As [Byte]() = New [Byte](Convert.ToInt32(fs.Length - 1)) {}
            fs.Read(data, 0, data.Length)
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If

            request.ContentLength = data.Length
            ' The request stream is opened only after ContentLength is set, and it is closed
            ' before GetResponse so the upload can complete.
            sReadStream = request.GetRequestStream()
            sReadStream.Write(data, 0, data.Length)
            If Not sReadStream Is Nothing Then
                sReadStream.Close()
                sReadStream.Dispose()
            End If
            ' GetResponse finishes the upload; a server rejection throws and the method returns
            ' False.
            Dim myresp As System.Net.FtpWebResponse = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
            myresp.Close()
            Return True
        Catch exx As Exception
            If Not sReadStream Is Nothing Then
                sReadStream.Close()
                sReadStream.Dispose()
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If
            Return False
        End Try
    End Function

End Class
