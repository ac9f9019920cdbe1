' Describes one e-mail for the COM-facing send: addresses, subject, body, attachments and
' priority. The body is plain text and the priority Normal unless set otherwise.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CWMensagemMailInput
  Public Property De As String
  Public Property Para As String
  Public Property CC As String
  Public Property Bcc As String
  Public Property Assunto As String
  Public Property Mensagem As String
  Public Property IsMensagemHtml As Boolean = False
  Public Property Anexos As String
  Public Property Prioridade As PrioridadeMail = PrioridadeMail.Normal

  Public Enum PrioridadeMail
    Normal = 0
    Low = 1
    High = 2
  End Enum


End Class
