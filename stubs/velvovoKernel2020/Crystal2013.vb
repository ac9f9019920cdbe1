' Stand-in for the kernel library's Crystal2013, its report export over a report engine. The engine
' is not rebuilt: ExecutaMapa checks that the layout file exists and writes a plain one-page PDF that
' names the layout and lists the parameters with their values.
Imports System.IO
Imports System.Text

Public Class Crystal2013
    Public Enum EnumDestino
        exportar_pdf
    End Enum

    Public Property Destino As EnumDestino
    Public Property MapaNome As String
    Public Property MapaPercurso As String
    Public Property FicheiroDestino As String
    Public Property SqlServidor As String
    Public Property SqlBaseDados As String
    Public Property SqlUser As String
    Public Property SqlPassword As String
    Public Property Parametros As New DataTable("Parametros")

    Public Sub New()
        Parametros.Columns.Add("Parametro", GetType(String))
        Parametros.Columns.Add("vTexto", GetType(String))
        Parametros.Columns.Add("vNumero", GetType(Double))
    End Sub

    Public Function ExecutaMapa() As Result
        Dim mapa As String = MapaPercurso & MapaNome
        If Not File.Exists(mapa) Then Return New Result(Result.EnumResultType.error, "Crystal2013::ExecutaMapa: o mapa " & mapa & " não existe.")

        Dim texto As New StringBuilder("BT /F1 11 Tf 14 TL 50 800 Td (" & PdfText("Mapa: " & MapaNome) & ") Tj")
        For Each p As DataRow In Parametros.Rows
            texto.Append(" T* (" & PdfText(p("Parametro") & " = " & If(IsDBNull(p("vTexto")), p("vNumero"), p("vTexto"))) & ") Tj")
        Next
        texto.Append(" ET")

        Dim objetos() As String = {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            "<< /Length " & texto.Length & " >>" & vbLf & "stream" & vbLf & texto.ToString() & vbLf & "endstream"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim xref As New StringBuilder("xref" & vbLf & "0 " & (objetos.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For i As Integer = 0 To objetos.Length - 1
            xref.Append(pdf.Length.ToString("0000000000") & " 00000 n " & vbLf)
            pdf.Append((i + 1) & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
        Next
        Dim inicioXref As Integer = pdf.Length
        pdf.Append(xref.ToString() & "trailer" & vbLf & "<< /Size " & (objetos.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & inicioXref & vbLf & "%%EOF" & vbLf)
        ' Latin-1 keeps one byte a character, so the offsets above hold, and matches WinAnsi for accents.
        File.WriteAllText(FicheiroDestino, pdf.ToString(), Encoding.GetEncoding("iso-8859-1"))
        Return New Result(Result.EnumResultType.success, "")
    End Function

    Private Shared Function PdfText(ByVal s As String) As String
        Return s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
    End Function
End Class
