' Server, database, login and password, used both for the kernel's database settings and for the
' report's SQL login.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CwSqlConnection
  Public Property Servidor As String
  Public Property BaseDados As String
  Public Property Utilizador As String
  Public Property Password As String
End Class
