Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Indirizzo del server FTP dei giornali (Gazzettino, Messaggero, Mattino, Corriere
        ''' Adriatico): un host, con ":porta" facoltativo (es. "127.0.0.1:2121"). Il modulo Ftp lo
        ''' usa al posto dell'indirizzo fisso che le schermate dei giornali scrivono nei loro URL,
        ''' che è anche il valore predefinito. Si imposta in WinLucy.exe.config, sezione
        ''' applicationSettings/WindowsApplication1.My.MySettings.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("203.0.113.10")>
        Public ReadOnly Property ServerFtpGiornali() As String
            Get
                Return CType(Me("ServerFtpGiornali"), String)
            End Get
        End Property

        ''' <summary>
        ''' Indirizzo del server FTP di L'Adige (host, con ":porta" facoltativo), che WebLAdige
        ''' scrive come ftp://ftp.ladige.it, il valore predefinito: il modulo Ftp porta a questo
        ''' indirizzo gli URL con quell'host. Si imposta in WinLucy.exe.config come l'altro.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("ftp.ladige.it")>
        Public ReadOnly Property ServerFtpLAdige() As String
            Get
                Return CType(Me("ServerFtpLAdige"), String)
            End Get
        End Property

        ''' <summary>
        ''' Indirizzo del server FTP del Libro Parlato di Feltre (host, con ":porta" facoltativo), a
        ''' cui LibroParlatoFeltre carica l'elenco degli audiolibri gratuiti scaricati; il valore
        ''' predefinito è il server che il codice nomina. Si imposta in WinLucy.exe.config.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("ftp.libroparlato.org")>
        Public ReadOnly Property ServerFtpLibroParlato() As String
            Get
                Return CType(Me("ServerFtpLibroParlato"), String)
            End Get
        End Property

    End Class

End Namespace
