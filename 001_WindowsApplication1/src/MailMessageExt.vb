Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.IO

Public Class MailMessageExt

#Region "Save to file *.msg"
    Public Shared Sub Save(Message As MailMessage, FileName As String)

        Dim [CType] = GetType(SmtpClient).Assembly.GetType("System.Net.Mail.MailWriter")

        ' FileMode.Create overwrites an existing file.
        Using FileStream = New FileStream(FileName, FileMode.Create)
            Dim MailWriter = [CType].GetConstructor(BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Stream)}, Nothing).Invoke(New Object() {FileStream})

            Dim Method = GetType(MailMessage).GetMethod("Send", BindingFlags.Instance Or BindingFlags.NonPublic)

            Dim Exept = False
            Try
                ' The two-argument Send form is tried first; if that call throws, the
                ' three-argument form is tried with the same writer.
                Method.Invoke(Message, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {MailWriter, True}, Nothing)
            Catch ex As Exception
                Exept = True
            End Try

            If Exept Then
                Exept = False
                Try
                    Method.Invoke(Message, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {MailWriter, True, True}, Nothing)
                Catch ex As Exception
                    Exept = True
                End Try
            End If

            ' Close is called inside the Using block, so the writer finishes while the file stream
            ' is still open.
            MailWriter.GetType().GetMethod("Close", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(MailWriter, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {}, Nothing)
        End Using

    End Sub
#End Region


End Class
