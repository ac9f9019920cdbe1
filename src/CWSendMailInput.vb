' Pairs a message with its SMTP server settings; both are created with the object, so neither
' starts as Nothing.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CWSendMailInput
  Public Property Mensagem As New CWMensagemMailInput
  Public Property Servidor As New CWServidorSmtpInput
End Class
