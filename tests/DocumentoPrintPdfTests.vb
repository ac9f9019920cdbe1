Imports System.IO
Imports System.Text
Imports MySqlConnector
Imports Xunit

' Runs against the MariaDB that stubs/start.sh sets up; each test makes the rows it needs.
Public Class DocumentoPrintPdfTests
    ''' <summary>
    ''' The code under test gets these same values through inp.Connection, so this helper and the
    ''' wrapper read and write one database.
    ''' </summary>
    Private Const Servidor As String = "localhost", BaseDados As String = "galvotia", Utilizador As String = "galvotia", Password As String = "galvotia"

    Private Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using cn As New MySqlConnection($"Server={Servidor};Database={BaseDados};User ID={Utilizador};Password={Password}"), cmd As New MySqlCommand(text, cn)
            cn.Open()
            For i As Integer = 0 To values.Length - 1 : cmd.Parameters.AddWithValue("@p" & i, values(i)) : Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' Makes a folder with the layout file and the input for document FT-1-numero-2026, as a COM
    ' client fills it; the folder is given without a trailing slash.
    Private Shared Function Entrada(ByVal numero As Integer, ByVal user As String, ByRef pdf As String) As Object
        Dim pasta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(pasta)
        ' An empty file is enough, since the stub Crystal2013 only checks that the layout exists
        ' and never reads it.
        File.WriteAllText(Path.Combine(pasta, "Fatura.rpt"), "")
        pdf = Path.Combine(pasta, "documento.pdf")
        Dim inp As Object = CreateObject("galvoTia.CWDocumentPrintToFileInput")
        inp.Connection.Servidor = Servidor
        inp.Connection.BaseDados = BaseDados
        inp.Connection.Utilizador = Utilizador
        inp.Connection.Password = Password
        inp.TipoDocumento = "FT" : inp.Serie = 1 : inp.NumeroDocumento = numero : inp.Ano = 2026
        inp.PercursoModelo = pasta : inp.NomeModelo = "Fatura.rpt" : inp.NomeFicheiroDestino = pdf
        inp.Utilizador = user : inp.NumeroVias = 2
        Return inp
    End Function

    <Fact>
    Public Sub PrintsStoredDocumentAndReplacesUsersPrintRecord()
        Dim numero As Integer = New Random().Next(1, Integer.MaxValue)
        ' The apostrophe and the accented letter send the name through SQL quoting and through the
        ' Latin-1 PDF, which is read back below with the same encoding.
        Dim user As String = "d'Ávila " & numero
        Sql("INSERT INTO DocGcCab (TPDOC, SERIE, NNUMDOC, ANO, HASHSIGN) VALUES ('FT', 1, @p0, 2026, 'ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefgh')", numero)
        ' Keys go past every existing CHAVE. With MAX(CHAVE) at 40, maior is 42, this user's old
        ' row takes 41, the other user's row takes 42, and the new record is expected at 43.
        Dim maior As Integer = Sql("SELECT COALESCE(MAX(CHAVE), 0) + 2 FROM Impressa")
        Sql("INSERT INTO Impressa (CHAVE, UTILIZ) VALUES (@p0, @p1), (@p2, 'outro')", maior - 1, user, maior)
        Dim pdf As String = Nothing
        Dim inp As Object = Entrada(numero, user, pdf)

        Dim r As Object = CreateObject("galvoTia.ComWrapperCrystal2013").DocumentoPrintPdf(inp)

        ' Joining Tipo and Mensagem makes a failed run show the error text in the assertion
        ' output.
        Assert.Equal("success: ", r.Tipo.ToString() & ": " & r.Mensagem)
        Dim texto As String = File.ReadAllText(pdf, Encoding.GetEncoding("iso-8859-1"))
        Assert.StartsWith("%PDF", texto)
        Assert.Contains(user, texto)
        ' 'AKUe ' is made of the stored HASHSIGN's characters at indexes 0, 10, 20 and 30,
        ' followed by a space.
        Assert.Equal("AKUe ", Sql("SELECT HASHSIGN FROM Impressa WHERE CHAVE = @p0 AND UTILIZ = @p1", maior + 1, user))
        ' A count of one shows that the user's earlier row was removed and only the new record is
        ' left.
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Impressa WHERE UTILIZ = @p0", user))
    End Sub

    <Fact>
    Public Sub DocumentNotStoredGivesErrorAndNoPdf()
        ' The number is negated so it can never match a row the other test inserts, since that
        ' test only uses positive numbers.
        Dim numero As Integer = -New Random().Next(1, Integer.MaxValue)
        Dim pdf As String = Nothing
        Dim inp As Object = Entrada(numero, "ninguem", pdf)

        Dim r As Object = CreateObject("galvoTia.ComWrapperCrystal2013").DocumentoPrintPdf(inp)

        Assert.Equal(CwResult.EnumResultType.error, r.Tipo)
        Assert.EndsWith($"Documento FT-1-{numero}-2026 Não existe.", r.Mensagem)
        Assert.False(File.Exists(pdf))
    End Sub
End Class
