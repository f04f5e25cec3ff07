''' <summary>
''' Wraps OLE DB work on one database file: AccessLink opens a connection from DBName and DBPass,
''' which must be set first, and the two helpers run SQL on it, turning exceptions into Nothing or
''' False.
''' </summary>
Public Class clsConn
    Public DBName As String
    Public DBPass As String

    '打开 Access 数据库 DBName，打不开时返回未打开的连接
    Public Function AccessLink() As OleDb.OleDbConnection
        AccessLink = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBName & ";Jet OLEDB:Database Password=" & DBPass)
        Try
            ' A failed open is swallowed, so later helper calls on the connection fail instead.
            AccessLink.Open()
        Catch myerror As Exception
        End Try
    End Function

    '查询失败时返回 Nothing
    Public Function GetDROle(ByVal Sql As String, ByVal Conn As OleDb.OleDbConnection) As OleDb.OleDbDataReader
        Try
            Return New OleDb.OleDbCommand(Sql, Conn).ExecuteReader
        Catch myerror As Exception
            Return Nothing
        End Try
    End Function

    Public Function ExecSQLOle(ByVal Sql As String, ByVal Conn As OleDb.OleDbConnection) As Boolean
        Try
            Call New OleDb.OleDbCommand(Sql, Conn).ExecuteNonQuery()
            Return True
        Catch myerror As Exception
            Return False
        End Try
    End Function
End Class
