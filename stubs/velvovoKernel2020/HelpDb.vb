' Stand-in for the kernel library's HelpDb, its access to the ERP's SQL database: here the tables
' DocGcCab and Impressa live on MariaDB (stubs/schema.sql) and are reached through MySqlConnector.
Imports MySqlConnector

Public Class HelpDb
    Public Shared Property DbServer As String
    Public Shared Property DbDataBase As String
    Public Shared Property DbUserId As String
    Public Shared Property DbPassword As String

    Public Shared Function DocGcCabGenericGet(ByVal where As String, ByVal orderBy As String) As DataTable
        Return GenericGet("DocGcCab", where, orderBy)
    End Function

    Public Shared Function ImpressaGenericGet(ByVal where As String, ByVal orderBy As String) As DataTable
        Return GenericGet("Impressa", where, orderBy)
    End Function

    Public Shared Sub ImpressaGenericDel(ByVal where As String)
        Execute("DELETE FROM Impressa WHERE " & where)
    End Sub

    Public Shared Sub ImpressaGenericInsert(ByVal chave As Integer, ByVal utiliz As String, ByVal tpDoc As String, ByVal ano As Integer, ByVal serie As Integer, ByVal nNumDoc As Integer, ByVal nVias As Integer, ByVal hashSign As String)
        Execute("INSERT INTO Impressa (CHAVE, UTILIZ, TPDOC, ANO, SERIE, NNUMDOC, NVIAS, HASHSIGN) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                chave, utiliz, tpDoc, ano, serie, nNumDoc, nVias, hashSign)
    End Sub

    Public Shared Function NotNull(ByVal value As Object, ByVal [default] As Object) As Object
        If IsNothing(value) OrElse IsDBNull(value) Then Return [default]
        Return value
    End Function

    Private Shared Function Connect() As MySqlConnection
        Dim cn As New MySqlConnection(New MySqlConnectionStringBuilder With {
            .Server = DbServer, .Database = DbDataBase, .UserID = DbUserId, .Password = DbPassword}.ConnectionString)
        cn.Open()
        Return cn
    End Function

    Private Shared Function GenericGet(ByVal table As String, ByVal where As String, ByVal orderBy As String) As DataTable
        Dim sql As String = "SELECT * FROM " & table
        If where <> "" Then sql &= " WHERE " & where
        If orderBy <> "" Then sql &= " ORDER BY " & orderBy
        Dim dt As New DataTable(table)
        Using cn As MySqlConnection = Connect(), da As New MySqlDataAdapter(sql, cn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    Private Shared Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Using cn As MySqlConnection = Connect(), cmd As New MySqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
