' Wraps one connection, created with the object, for COM clients.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CwSqlConnectioninput
  Public Connection As New CwSqlConnection

End Class
