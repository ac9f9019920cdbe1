''' <summary>
''' COM entry point for the PDF export: each call creates a new BLCrystal2013 and returns its result
''' unchanged. The ComClass attribute reads its class, interface and events identifiers from the
''' constants below.
''' </summary>
<ComClass(ComWrapperCrystal2013.ClassId, ComWrapperCrystal2013.InterfaceId, ComWrapperCrystal2013.EventsId)>
Public Class ComWrapperCrystal2013

  Public Const ClassId As String = "e0f11a8c-6001-48a1-9716-c7af4f0f7dec"
  Public Const InterfaceId As String = "8a31b65a-f954-4c45-9b24-906bfeda23bd"
  Public Const EventsId As String = "27ea37a4-dc6d-40f4-9777-7f5ac7cd3663"

  Public Function DocumentoPrintPdf(ByVal pInput As CWDocumentPrintToFileInput) As CwResult
    Dim bl As New BLCrystal2013
    Return bl.DocumentoPrintPdf(pInput)
  End Function

  Public Sub New()
    MyBase.New()
  End Sub

End Class
