''' <summary>
''' COM entry point for sending mail: each call creates a new BLSmtp and returns its CwResult as is.
''' The ComClass attribute takes its three identifiers from the constants declared below.
''' </summary>
<ComClass(ComWrapperSmtp.ClassId, ComWrapperSmtp.InterfaceId, ComWrapperSmtp.EventsId)>
Public Class ComWrapperSmtp

  Public Const ClassId As String = "9b847329-5476-4a8a-ba80-df13099e44d2"
  Public Const InterfaceId As String = "14039275-ad5f-46b6-a7e7-51147aebf822"
  Public Const EventsId As String = "bcfa8462-d304-40e8-89ae-7ffffbb841db"

  Public Function SendMail(ByVal msgInput As CWMensagemMailInput, ByVal srvInput As CWServidorSmtpInput) As CwResult
    Dim bl As New BLSmtp
    Return bl.SendMail(msgInput, srvInput)
  End Function

  Public Sub New()
    MyBase.New()
  End Sub
End Class
