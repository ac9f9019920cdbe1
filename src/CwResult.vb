' Result returned by both COM calls: a success, error or warning type, a message and a numeric
' error code. Each constructor sets all three; the parameterless one gives success, an empty
' message and code 0.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CwResult
  Public Enum EnumResultType
    success = 0
    [error] = 1
    warning = 2
  End Enum

  Public Property Tipo As EnumResultType
  Public Property Mensagem As String
  Public Property Erro As Integer

  Public Sub New(ByVal Type As EnumResultType, ByVal Message As String)
    Tipo = Type
    Mensagem = Message
    Erro = 0
  End Sub

  ''' <summary>
  ''' Me.Erro is needed here because the parameter hides the property of the same name.
  ''' </summary>
  Public Sub New(ByVal Type As EnumResultType, ByVal Message As String, ByVal Erro As Integer)
    Tipo = Type
    Mensagem = Message
    Me.Erro = Erro

  End Sub

  Public Sub New()
    Tipo = EnumResultType.success
    Mensagem = String.Empty
    Erro = 0
  End Sub

End Class
