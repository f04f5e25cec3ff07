'Stand-in for the Access database engine behind OLE DB (Jet): under Mono, System.Data's
'OleDbConnection.Open is not implemented and Jet is Windows-only. Only the members that clsConn and
'clsGongJu call; the SQL goes on to Mono.Data.Sqlite, so a Config.TST here is a SQLite file at the
'connection string's Data Source ("\" read as "/"). The database password is not checked.
Namespace System.Data.OleDb
    Public Class OleDbConnection
        Private ConnStr As String
        Friend Conn As Mono.Data.Sqlite.SqliteConnection

        Public Sub New(ByVal ConnectionString As String)
            ConnStr = ConnectionString
        End Sub

        Public Sub Open()
            Dim FileName As String = ""
            For Each Part As String In Split(ConnStr, ";")
                If Part.StartsWith("Data Source=") Then FileName = Replace(Mid(Part, 13), "\", "/")
            Next
            If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("Could not find file '" & FileName & "'.")
            Conn = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & FileName)
            Conn.Open()
        End Sub

        Public Sub Close()
            If Conn IsNot Nothing Then Conn.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private Cmd As Mono.Data.Sqlite.SqliteCommand

        Public Sub New(ByVal Sql As String, ByVal Connection As OleDbConnection)
            Cmd = New Mono.Data.Sqlite.SqliteCommand(Sql, Connection.Conn)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Cmd)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using Cmd
                Return Cmd.ExecuteNonQuery
            End Using
        End Function
    End Class

    Public Class OleDbDataReader
        Private Cmd As Mono.Data.Sqlite.SqliteCommand
        Private Reader As Mono.Data.Sqlite.SqliteDataReader

        Friend Sub New(ByVal SqliteCmd As Mono.Data.Sqlite.SqliteCommand)
            Cmd = SqliteCmd
            Reader = Cmd.ExecuteReader
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Return Reader(Name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return Reader(Index)
            End Get
        End Property

        Public Sub Close()
            Reader.Close()
            Cmd.Dispose()
        End Sub
    End Class
End Namespace
