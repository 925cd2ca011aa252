Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.IO

Public Module MailMessageExt

#Region "Save to file *.msg"
    <Extension()>
    Public Sub Save(Message As MailMessage, FileName As String)

        ' The message is written as .eml through MimeKit; FileMode.Create overwrites an existing file.
        Using FileStream = New FileStream(FileName, FileMode.Create)
            MimeKit.MimeMessage.CreateFromMailMessage(Message).WriteTo(FileStream)
        End Using

    End Sub
#End Region


End Module
