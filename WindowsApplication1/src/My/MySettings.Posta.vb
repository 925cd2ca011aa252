Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Server SMTP del servizio di posta WinLucy: l'account WinLucy e la richiesta di un
        ''' account WinLucy (Form1.Posta.vb) spediscono da qui. Il valore predefinito è l'indirizzo
        ''' che il codice scriveva; si imposta in WinLucy.exe.config, sezione
        ''' applicationSettings/WindowsApplication1.My.MySettings.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("smtp.mailservice.example")>
        Public ReadOnly Property ServerSmtpWinLucy() As String
            Get
                Return CType(Me("ServerSmtpWinLucy"), String)
            End Get
        End Property

        ''' <summary>Porta del server SMTP del servizio di posta WinLucy.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("25")>
        Public ReadOnly Property PortaSmtpWinLucy() As Integer
            Get
                Return CType(Me("PortaSmtpWinLucy"), Integer)
            End Get
        End Property

        ''' <summary>Server POP3 del servizio di posta WinLucy (account WinLucy).</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("pop3.mailservice.example")>
        Public ReadOnly Property ServerPop3WinLucy() As String
            Get
                Return CType(Me("ServerPop3WinLucy"), String)
            End Get
        End Property

        ''' <summary>Porta del server POP3 del servizio di posta WinLucy.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("110")>
        Public ReadOnly Property PortaPop3WinLucy() As Integer
            Get
                Return CType(Me("PortaPop3WinLucy"), Integer)
            End Get
        End Property

    End Class

End Namespace
