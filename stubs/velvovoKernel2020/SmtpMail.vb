' Stand-in for the kernel library's mail types: SmtpMail sends a MensagemMail through a ServidorSmtp
' with System.Net.Mail. A failure is thrown to the caller.
Imports System.Net
Imports System.Net.Mail

Public Class ServidorSmtp
    Public Property Nome As String
    Public Property Port As Integer
    Public Property EnableSSL As Boolean
    Public Property Utilizador As String
    Public Property Password As String
End Class

Public Class MensagemMail
    Public Property De As String
    Public Property Para As String
    Public Property CC As String
    Public Property Bcc As String
    Public Property Assunto As String
    Public Property Mensagem As String
    Public Property IsMensagemHtml As Boolean
    ''' <summary>Attachment file paths separated by ';'.</summary>
    Public Property Anexos As String
    Public Property Prioridade As MailPriority
End Class

Public Class SmtpMail
    Public Function SendMail(ByVal msg As MensagemMail, ByVal srv As ServidorSmtp) As Result
        Using m As New MailMessage()
            m.From = New MailAddress(msg.De)
            For Each a As String In Lista(msg.Para) : m.To.Add(a) : Next
            For Each a As String In Lista(msg.CC) : m.CC.Add(a) : Next
            For Each a As String In Lista(msg.Bcc) : m.Bcc.Add(a) : Next
            For Each f As String In Lista(msg.Anexos) : m.Attachments.Add(New Attachment(f)) : Next
            m.Subject = msg.Assunto
            m.Body = msg.Mensagem
            m.IsBodyHtml = msg.IsMensagemHtml
            m.Priority = msg.Prioridade
            Using c As New SmtpClient(srv.Nome, srv.Port)
                c.EnableSsl = srv.EnableSSL
                If Not String.IsNullOrEmpty(srv.Utilizador) Then c.Credentials = New NetworkCredential(srv.Utilizador, srv.Password)
                c.Send(m)
            End Using
        End Using
        Return New Result(Result.EnumResultType.success, "")
    End Function

    Private Shared Function Lista(ByVal s As String) As IEnumerable(Of String)
        Return (If(s, "")).Split(";"c).Select(Function(x) x.Trim()).Where(Function(x) x <> "")
    End Function
End Class
