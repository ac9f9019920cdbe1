' Does the COM client's part: creates galvoTia's classes by ProgId, fills the inputs from the
' command line, calls one job and prints the result.
Module Program
    Sub Main(ByVal args() As String)
        Dim r As Object
        If args.Length = 13 AndAlso args(0) = "pdf" Then
            ' pdf SERVER DATABASE USER PASSWORD TPDOC SERIE NUMERO ANO LAYOUTFOLDER LAYOUT PDFFILE UTILIZADOR
            Dim inp As Object = CreateObject("galvoTia.CWDocumentPrintToFileInput")
            inp.Connection.Servidor = args(1)
            inp.Connection.BaseDados = args(2)
            inp.Connection.Utilizador = args(3)
            inp.Connection.Password = args(4)
            inp.TipoDocumento = args(5)
            inp.Serie = args(6)
            inp.NumeroDocumento = args(7)
            inp.Ano = args(8)
            inp.PercursoModelo = args(9)
            inp.NomeModelo = args(10)
            inp.NomeFicheiroDestino = args(11)
            inp.Utilizador = args(12)
            inp.NumeroVias = 1
            r = CreateObject("galvoTia.ComWrapperCrystal2013").DocumentoPrintPdf(inp)
        ElseIf args.Length = 7 AndAlso args(0) = "mail" Then
            ' mail HOST PORT FROM TO SUBJECT BODY
            Dim srv As Object = CreateObject("galvoTia.CWServidorSmtpInput")
            srv.Nome = args(1)
            srv.Port = args(2)
            Dim msg As Object = CreateObject("galvoTia.CWMensagemMailInput")
            msg.De = args(3)
            msg.Para = args(4)
            msg.Assunto = args(5)
            msg.Mensagem = args(6)
            r = CreateObject("galvoTia.ComWrapperSmtp").SendMail(msg, srv)
        Else
            Console.WriteLine("usage: example pdf SERVER DATABASE USER PASSWORD TPDOC SERIE NUMERO ANO LAYOUTFOLDER LAYOUT PDFFILE UTILIZADOR")
            Console.WriteLine("       example mail HOST PORT FROM TO SUBJECT BODY")
            Return
        End If
        Console.WriteLine("Tipo: {0}", r.Tipo)
        Console.WriteLine("Mensagem: {0}", r.Mensagem)
    End Sub
End Module
