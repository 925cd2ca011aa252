' Stand-in for OpenPop.NET (POP3 client and MIME parser, not served here): a facade over NuGet
' MailKit/MimeKit with only the namespaces, types and members WinLucy calls (EMail.vb; Form1.vb,
' Form1.Impostazioni.vb, Editor.Menu.vb and Common.Inizializzazione.vb only import the namespaces). Messages are numbered
' from 1, as in OpenPop. A message keeps the bytes it was read from, and Save writes them back.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net.Mail
Imports System.Text

Namespace OpenPop.Pop3

    ''' <summary>How Authenticate logs in.</summary>
    Public Enum AuthenticationMethod
        ''' <summary>The strongest method the server offers (APOP, SASL, then USER/PASS).</summary>
        Auto
        ''' <summary>The plain USER and PASS commands.</summary>
        UsernameAndPassword
    End Enum

    ''' <summary>A POP3 session.</summary>
    Public Class Pop3Client

        Private ReadOnly client As New MailKit.Net.Pop3.Pop3Client()

        Public Sub New()
            ' Every certificate is accepted, as with a self-signed test server.
            client.ServerCertificateValidationCallback = Function(s, c, ch, e) True
            client.CheckCertificateRevocation = False
        End Sub

        ''' <summary>True while the session is open.</summary>
        Public ReadOnly Property Connected As Boolean
            Get
                Return client.IsConnected
            End Get
        End Property

        ''' <summary>Connects over SSL from the start when useSsl is True, else in plain text.</summary>
        Public Sub Connect(ByVal hostname As String, ByVal port As Integer, ByVal useSsl As Boolean)
            client.Connect(hostname, port, If(useSsl, MailKit.Security.SecureSocketOptions.SslOnConnect, MailKit.Security.SecureSocketOptions.None))
        End Sub

        ''' <summary>Logs in; throws when the server refuses.</summary>
        Public Sub Authenticate(ByVal username As String, ByVal password As String, Optional ByVal authenticationMethod As AuthenticationMethod = AuthenticationMethod.Auto)
            If authenticationMethod = AuthenticationMethod.UsernameAndPassword Then
                client.AuthenticationMechanisms.Clear()
                client.Capabilities = client.Capabilities And Not MailKit.Net.Pop3.Pop3Capabilities.Apop
            End If
            client.Authenticate(username, password)
        End Sub

        ''' <summary>The number of messages in the mailbox.</summary>
        Public Function GetMessageCount() As Integer
            Return client.Count
        End Function

        ''' <summary>Downloads message number messageNumber (1 is the first).</summary>
        Public Function GetMessage(ByVal messageNumber As Integer, Optional ByVal configuration As Object = Nothing) As OpenPop.Mime.Message
            Using flusso As Stream = client.GetStream(messageNumber - 1)
                Return OpenPop.Mime.Message.Load(flusso)
            End Using
        End Function

        ''' <summary>Marks message number messageNumber (1 is the first) for deletion at Disconnect.</summary>
        Public Sub DeleteMessage(ByVal messageNumber As Integer)
            client.DeleteMessage(messageNumber - 1)
        End Sub

        ''' <summary>Ends the session with QUIT, which makes the server apply the deletions.</summary>
        Public Sub Disconnect()
            client.Disconnect(True)
        End Sub

    End Class

End Namespace

Namespace OpenPop.Mime

    ''' <summary>A parsed message together with the bytes it was parsed from.</summary>
    Public Class Message

        Private ReadOnly grezzo As Byte()
        Private ReadOnly mime As MimeKit.MimeMessage
        Private ReadOnly intestazioni As OpenPop.Mime.Header.MessageHeader

        Private Sub New(ByVal bytes As Byte())
            grezzo = bytes
            mime = MimeKit.MimeMessage.Load(New MemoryStream(bytes, False))
            intestazioni = New OpenPop.Mime.Header.MessageHeader(mime)
        End Sub

        ''' <summary>Reads a whole message (RFC 822 bytes) from the stream.</summary>
        Public Shared Function Load(ByVal messageStream As Stream) As Message
            Using copia As New MemoryStream()
                messageStream.CopyTo(copia)
                Return New Message(copia.ToArray())
            End Using
        End Function

        ''' <summary>Writes the message's bytes to the file, replacing it.</summary>
        Public Sub Save(ByVal file As FileInfo)
            System.IO.File.WriteAllBytes(file.FullName, grezzo)
        End Sub

        Public ReadOnly Property Headers As OpenPop.Mime.Header.MessageHeader
            Get
                Return intestazioni
            End Get
        End Property

        ' Text parts that make up the body: text/* leaves that are not attachments.
        Private Function PartiTesto() As IEnumerable(Of MimeKit.TextPart)
            Return mime.BodyParts.OfType(Of MimeKit.TextPart)().Where(Function(p) Not p.IsAttachment)
        End Function

        ''' <summary>The first text/plain body part, or Nothing.</summary>
        Public Function FindFirstPlainTextVersion() As MessagePart
            Dim p As MimeKit.TextPart = PartiTesto().FirstOrDefault(Function(t) t.IsPlain)
            Return If(p Is Nothing, Nothing, New MessagePart(p))
        End Function

        ''' <summary>The first text/html body part, or Nothing.</summary>
        Public Function FindFirstHtmlVersion() As MessagePart
            Dim p As MimeKit.TextPart = PartiTesto().FirstOrDefault(Function(t) t.IsHtml)
            Return If(p Is Nothing, Nothing, New MessagePart(p))
        End Function

        ''' <summary>Every text body part, in message order.</summary>
        Public Function FindAllTextVersions() As List(Of MessagePart)
            Return PartiTesto().Select(Function(t) New MessagePart(t)).ToList()
        End Function

        ''' <summary>
        ''' Every leaf part that is not body text: parts marked as attachments, and any non-text
        ''' part (inline images, attached messages …).
        ''' </summary>
        Public Function FindAllAttachments() As List(Of MessagePart)
            Return mime.BodyParts.Where(Function(p) Not TypeOf p Is MimeKit.TextPart OrElse DirectCast(p, MimeKit.TextPart).IsAttachment) _
                                 .Select(Function(p) New MessagePart(p)).ToList()
        End Function

        ''' <summary>
        ''' The message as a System.Net.Mail.MailMessage: sender, recipients, subject and body
        ''' (the plain text part, else the HTML part with IsBodyHtml). Attachments are not copied.
        ''' </summary>
        Public Function ToMailMessage() As MailMessage
            Dim m As New MailMessage()
            Dim mittente As MimeKit.MailboxAddress = mime.From.Mailboxes.FirstOrDefault()
            If mittente IsNot Nothing Then
                Dim a As MailAddress = Indirizzo(mittente)
                If a IsNot Nothing Then m.From = a
            End If
            Aggiungi(m.To, mime.To)
            Aggiungi(m.CC, mime.Cc)
            Aggiungi(m.Bcc, mime.Bcc)
            Aggiungi(m.ReplyToList, mime.ReplyTo)
            m.Subject = If(mime.Subject, "")
            Dim testo As MessagePart = FindFirstPlainTextVersion()
            If testo IsNot Nothing Then
                m.Body = testo.GetBodyAsText()
            Else
                Dim html As MessagePart = FindFirstHtmlVersion()
                If html IsNot Nothing Then
                    m.Body = html.GetBodyAsText()
                    m.IsBodyHtml = True
                End If
            End If
            Return m
        End Function

        Private Shared Sub Aggiungi(ByVal elenco As MailAddressCollection, ByVal indirizzi As MimeKit.InternetAddressList)
            For Each casella As MimeKit.MailboxAddress In indirizzi.Mailboxes
                Dim a As MailAddress = Indirizzo(casella)
                If a IsNot Nothing Then elenco.Add(a)
            Next
        End Sub

        ' Nothing when System.Net.Mail refuses the address.
        Private Shared Function Indirizzo(ByVal casella As MimeKit.MailboxAddress) As MailAddress
            Try
                Return If(String.IsNullOrEmpty(casella.Name), New MailAddress(casella.Address), New MailAddress(casella.Address, casella.Name))
            Catch ex As FormatException
                Return Nothing
            End Try
        End Function

    End Class

    ''' <summary>One part of a message: a body text or an attachment.</summary>
    Public Class MessagePart

        Private ReadOnly entita As MimeKit.MimeEntity

        Friend Sub New(ByVal entity As MimeKit.MimeEntity)
            entita = entity
        End Sub

        ''' <summary>The attachment's file name, or "noname" when the part gives none.</summary>
        Public ReadOnly Property FileName As String
            Get
                Dim nome As String = Nothing
                If entita.ContentDisposition IsNot Nothing Then nome = entita.ContentDisposition.FileName
                If String.IsNullOrEmpty(nome) Then nome = entita.ContentType.Name
                Return If(String.IsNullOrEmpty(nome), "noname", nome)
            End Get
        End Property

        ''' <summary>The decoded content as text, in the part's charset (UTF-8 when it names none).</summary>
        Public Function GetBodyAsText() As String
            If TypeOf entita Is MimeKit.TextPart Then Return DirectCast(entita, MimeKit.TextPart).Text
            Dim codifica As Encoding = If(entita.ContentType.CharsetEncoding, Encoding.UTF8)
            Return codifica.GetString(Contenuto())
        End Function

        ''' <summary>Writes the decoded content to the file, replacing it.</summary>
        Public Sub Save(ByVal file As FileInfo)
            System.IO.File.WriteAllBytes(file.FullName, Contenuto())
        End Sub

        ' The decoded bytes; an attached message gives its RFC 822 text.
        Private Function Contenuto() As Byte()
            Using flusso As New MemoryStream()
                If TypeOf entita Is MimeKit.MimePart Then
                    Dim parte As MimeKit.MimePart = DirectCast(entita, MimeKit.MimePart)
                    If parte.Content IsNot Nothing Then parte.Content.DecodeTo(flusso)
                ElseIf TypeOf entita Is MimeKit.MessagePart Then
                    DirectCast(entita, MimeKit.MessagePart).Message.WriteTo(flusso)
                End If
                Return flusso.ToArray()
            End Using
        End Function

    End Class

End Namespace

Namespace OpenPop.Mime.Header

    ''' <summary>The headers of a message, decoded.</summary>
    Public Class MessageHeader

        ''' <summary>The first sender, or Nothing when there is no From header.</summary>
        Public ReadOnly From As RfcMailAddress
        Public ReadOnly [To] As List(Of RfcMailAddress)
        Public ReadOnly Cc As List(Of RfcMailAddress)
        Public ReadOnly Bcc As List(Of RfcMailAddress)
        ''' <summary>The decoded subject, or Nothing when there is no Subject header.</summary>
        Public ReadOnly Subject As String
        ''' <summary>The Date header's text as written, or Nothing when there is none.</summary>
        Public ReadOnly [Date] As String
        ''' <summary>The Date header as a UTC time (DateTime.MinValue when it is missing).</summary>
        Public ReadOnly DateSent As DateTime

        Friend Sub New(ByVal mime As MimeKit.MimeMessage)
            Dim mittente As MimeKit.MailboxAddress = mime.From.Mailboxes.FirstOrDefault()
            If mittente IsNot Nothing Then
                From = New RfcMailAddress(mittente)
            ElseIf mime.Headers.Contains(MimeKit.HeaderId.From) Then
                From = New RfcMailAddress(mime.Headers(MimeKit.HeaderId.From).Trim())
            End If
            [To] = Elenco(mime.To)
            Cc = Elenco(mime.Cc)
            Bcc = Elenco(mime.Bcc)
            Subject = mime.Subject
            If mime.Headers.Contains(MimeKit.HeaderId.Date) Then [Date] = mime.Headers(MimeKit.HeaderId.Date).Trim()
            DateSent = If(mime.Date = DateTimeOffset.MinValue, DateTime.MinValue, mime.Date.UtcDateTime)
        End Sub

        Private Shared Function Elenco(ByVal indirizzi As MimeKit.InternetAddressList) As List(Of RfcMailAddress)
            Return indirizzi.Mailboxes.Select(Function(m) New RfcMailAddress(m)).ToList()
        End Function

    End Class

    ''' <summary>
    ''' One address of a header. ToString gives """Name"" &lt;address&gt;", or the bare address
    ''' when there is no name, or the header's text when it holds no readable address.
    ''' </summary>
    Public Class RfcMailAddress

        Private ReadOnly testo As String

        Friend Sub New(ByVal casella As MimeKit.MailboxAddress)
            testo = If(String.IsNullOrEmpty(casella.Name), casella.Address, """" & casella.Name & """ <" & casella.Address & ">")
        End Sub

        Friend Sub New(ByVal raw As String)
            testo = raw
        End Sub

        Public Overrides Function ToString() As String
            Return testo
        End Function

    End Class

End Namespace
