' Stand-in for OLE DB with SQL Server's SQLNCLI11, which don't run here: the members the project
' calls, handing its SQL on unchanged to SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb
  Public Class OleDbConnection
    Friend Connection As SqliteConnection

    Public Sub New(connectionString As String)
      Connection = New SqliteConnection(connectionString.Replace("Provider=SQLNCLI11;", ""))
    End Sub

    Public Sub Open()
      Connection.Open()
    End Sub

    Public Sub Dispose()
      Connection.Dispose()
    End Sub
  End Class

  Public Class OleDbCommand
    Private Command As SqliteCommand
    Public Parameters As OleDbParameterCollection

    Public Sub New(sql As String, connection As OleDbConnection)
      Command = New SqliteCommand(sql, connection.Connection)
      Parameters = New OleDbParameterCollection With {.Items = Command.Parameters}
    End Sub

    Public Function ExecuteReader() As OleDbDataReader
      Return New OleDbDataReader With {.Reader = Command.ExecuteReader()}
    End Function

    Public Sub ExecuteNonQuery()
      Command.ExecuteNonQuery()
    End Sub

    Public Sub Dispose()
      Command.Dispose()
    End Sub
  End Class

  Public Class OleDbParameterCollection
    Friend Items As SqliteParameterCollection

    ' SQLite binds them to the ? placeholders by position, as OLE DB does.
    Public Sub AddWithValue(parameterName As String, value As Object)
      Items.AddWithValue(parameterName, value)
    End Sub
  End Class

  Public Class OleDbDataReader
    Friend Reader As SqliteDataReader

    Public Function HasRows() As Boolean
      Return Reader.HasRows
    End Function

    Default Public ReadOnly Property Item(name As String) As Object
      Get
        Return Reader(name)
      End Get
    End Property

    Public Function Read() As Boolean
      Return Reader.Read()
    End Function

    Public Sub Dispose()
      Reader.Dispose()
    End Sub
  End Class
End Namespace
