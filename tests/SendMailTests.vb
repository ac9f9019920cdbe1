Imports System.IO
Imports Xunit

' Runs against the SMTP server that stubs/start.sh starts on 127.0.0.1:2525, which stores each
' message as a file in galvoTia-mail/new under the temporary folder.
Public Class SendMailTests
    ''' <summary>
    ''' Sets only the server address and a fixed sender, with no credentials or SSL. Each test then
    ''' fills in the rest of the message before it is sent.
    ''' </summary>
    Private Shared Function Enviar(ByVal preencher As Action(Of Object)) As Object
        Dim srv As Object = CreateObject("galvoTia.CWServidorSmtpInput")
        srv.Nome = "127.0.0.1"
        srv.Port = 2525
        Dim msg As Object = CreateObject("galvoTia.CWMensagemMailInput")
        msg.De = "erp@example.test"
        preencher(msg)
        Return CreateObject("galvoTia.ComWrapperSmtp").SendMail(msg, srv)
    End Function

    <Fact>
    Public Sub SendsHtmlMailWithCopyPriorityAndAttachment()
        ' A fresh subject tells this test's message apart from files that earlier runs left in the
        ' shared folder.
        Dim assunto As String = "Fatura " & Guid.NewGuid().ToString("N")
        Dim anexo As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        File.WriteAllText(anexo, "anexo")

        Dim r As Object = Enviar(Sub(msg)
                                     ' The stub's Lista splits on ';' and trims each part, so both
                                     ' addresses become To recipients.
                                     msg.Para = "ana@example.test; rui@example.test"
                                     msg.CC = "eva@example.test"
                                     msg.Assunto = assunto
                                     msg.Mensagem = "<p>Segue a fatura.</p>"
                                     msg.IsMensagemHtml = True
                                     msg.Prioridade = CWMensagemMailInput.PrioridadeMail.High
                                     msg.Anexos = anexo
                                 End Sub)

        Assert.Equal("success: ", r.Tipo.ToString() & ": " & r.Mensagem)
        ' Single fails when no stored file holds the subject, and also when more than one does.
        Dim guardada As String = Directory.GetFiles(Path.Combine(Path.GetTempPath(), "galvoTia-mail", "new")).
            Select(AddressOf File.ReadAllText).Single(Function(t) t.Contains(assunto))
        ' The checks cover both To addresses, the Cc header, the attachment's file name, the HTML
        ' content type and the header written for High priority.
        For Each parte As String In {"ana@example.test", "rui@example.test", "Cc: eva@example.test", Path.GetFileName(anexo), "text/html", "Priority: urgent"}
            Assert.Contains(parte, guardada)
        Next
    End Sub

    <Fact>
    Public Sub EmptyRecipientGivesError()
        Dim r As Object = Enviar(Sub(msg)
                                     ' An empty Para leaves the message with no recipient at all,
                                     ' so SmtpClient.Send throws. The wrapper is expected to
                                     ' return that as an error rather than let it escape.
                                     msg.Para = ""
                                     msg.Assunto = "sem destinatário"
                                 End Sub)

        Assert.Equal(CwResult.EnumResultType.error, r.Tipo)
        Assert.StartsWith("BLSmtp::SendMail: ", r.Mensagem)
    End Sub
End Class
