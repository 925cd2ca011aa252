Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Server SMTP della richiesta di assistenza (Strumenti, Assistenza: Form1.Strumenti.vb
        ''' RequireSupport). Il valore predefinito è l'indirizzo che il codice scriveva; si imposta
        ''' in WinLucy.exe.config, sezione applicationSettings/WindowsApplication1.My.MySettings.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("smtp.servizio.example")>
        Public ReadOnly Property ServerSmtpAssistenza() As String
            Get
                Return CType(Me("ServerSmtpAssistenza"), String)
            End Get
        End Property

        ''' <summary>Porta del server SMTP della richiesta di assistenza.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("25")>
        Public ReadOnly Property PortaSmtpAssistenza() As Integer
            Get
                Return CType(Me("PortaSmtpAssistenza"), Integer)
            End Get
        End Property

        ''' <summary>
        ''' Server SMTP da cui parte l'ordine dei Prodotti Garrovel (ProdottiGarrovel.SendOrder).
        ''' Il valore predefinito è l'indirizzo che il codice scriveva.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("smtp.vetrina.example")>
        Public ReadOnly Property ServerSmtpVetrina() As String
            Get
                Return CType(Me("ServerSmtpVetrina"), String)
            End Get
        End Property

        ''' <summary>Porta del server SMTP degli ordini dei Prodotti Garrovel.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("25")>
        Public ReadOnly Property PortaSmtpVetrina() As Integer
            Get
                Return CType(Me("PortaSmtpVetrina"), Integer)
            End Get
        End Property

        ''' <summary>
        ''' Host di cui Velocità Internet (Form1.InternetCultura.vb OpenVelocitaInternet) misura il ping. Il valore
        ''' predefinito è l'host che il codice scriveva.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("www.google.com")>
        Public ReadOnly Property HostPingVelocita() As String
            Get
                Return CType(Me("HostPingVelocita"), String)
            End Get
        End Property

    End Class

End Namespace
