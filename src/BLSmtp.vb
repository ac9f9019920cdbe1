' Sends one e-mail through the kernel's SMTP sender. The caller's message and server inputs are
' copied field by field into fresh kernel message and server objects, and the send is made. Its
' result, or the text of any exception, is returned as a CwResult.
Imports velvovoKernel2020

Public Class BLSmtp
    Public Function SendMail(ByVal msgInput As CWMensagemMailInput, ByVal srvInput As CWServidorSmtpInput) As CwResult
        Dim pRes As New CwResult(CwResult.EnumResultType.success, "")
        Try
            Dim smt As New velvovoKernel2020.SmtpMail
            Dim msg As New velvovoKernel2020.MensagemMail
            Dim srv As New velvovoKernel2020.ServidorSmtp


            ' Server name, credentials, SSL flag and port pass through unchanged; no defaults are
            ' filled in here.
            srv.Nome = srvInput.Nome
            srv.Utilizador = srvInput.Utilizador
            srv.Password = srvInput.Password
            srv.EnableSSL = srvInput.EnableSSL
            srv.Port = srvInput.Port

            msg.De = msgInput.De
            msg.Para = msgInput.Para
            msg.CC = msgInput.CC
            msg.Bcc = msgInput.Bcc
            msg.Assunto = msgInput.Assunto
            msg.Mensagem = msgInput.Mensagem
            msg.IsMensagemHtml = msgInput.IsMensagemHtml
            ' Attachments arrive as a single string and are handed on without splitting or
            ' checking.
            msg.Anexos = msgInput.Anexos
            msg.Prioridade = msgInput.Prioridade

            Dim resp As velvovoKernel2020.Result = smt.SendMail(msg, srv)
            pRes.Tipo = resp.Tipo
            pRes.Mensagem = resp.Mensagem
        Catch ex As Exception
            pRes.Tipo = CwResult.EnumResultType.error
            pRes.Mensagem = "BLSmtp::SendMail: " & ex.Message
            If Not IsNothing(ex.InnerException) Then pRes.Mensagem &= vbNewLine & "Inner : " & ex.InnerException.Message
        End Try
        Return pRes
    End Function
End Class
