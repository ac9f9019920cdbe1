' Stand-in for the kernel library's Result: the outcome of a kernel call, whose Tipo numbers are
' those of galvoTia's CwResult.EnumResultType.
Public Class Result
    Public Enum EnumResultType
        success = 0
        [error] = 1
        warning = 2
    End Enum

    Public Property Tipo As EnumResultType
    Public Property Mensagem As String

    Public Sub New(ByVal Tipo As EnumResultType, ByVal Mensagem As String)
        Me.Tipo = Tipo
        Me.Mensagem = Mensagem
    End Sub
End Class
