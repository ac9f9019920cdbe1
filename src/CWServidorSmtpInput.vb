' SMTP server settings for one send (host name, login, password, SSL flag and port), exposed to
' COM.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CWServidorSmtpInput
  Public Property Nome As String
  Public Property Utilizador As String
  Public Property Password As String
  Public Property EnableSSL As Boolean

  Public Property Port As Integer

End Class
