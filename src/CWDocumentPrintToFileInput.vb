' Input for the PDF export: the document key, report template name and folder, output file, user,
' copy count and database connection. It is exposed to COM clients through an AutoDual class
' interface.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CWDocumentPrintToFileInput
  Public TipoDocumento As String
  Public Serie As Integer
  Public Ano As Integer
  Public NumeroDocumento As Integer
  Public NomeModelo As String
  Public PercursoModelo As String
  Public NomeFicheiroDestino As String
  Public ProcessaImpressa As Boolean
  Public Utilizador As String
  Public NumeroVias As Integer
  ''' <summary>
  ''' The connection is created with the object, so callers can fill its properties directly.
  ''' </summary>
  Public Connection As New CwSqlConnection
End Class
