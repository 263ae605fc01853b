' Stand-in for Finisar.SQLite (the SQLite.NET ADO.NET provider, which no package registry serves):
' the three classes SQLiteHelper uses, handing on to Mono.Data.Sqlite and the system's libsqlite3.
' VB names ignore case, so Mono's types are written in full: SqliteConnection would be this
' file's SQLiteConnection.

Public Class SQLiteConnection
   Friend ReadOnly Inner As Mono.Data.Sqlite.SqliteConnection

   ''' <summary>
   ''' Takes Finisar's "Data Source=file;New=False;Version=3"; New=False (open an existing file
   ''' only) is Mono's FailIfMissing=True.
   ''' </summary>
   Public Sub New(ByVal connectionString As String)
      Dim builder As New Common.DbConnectionStringBuilder()
      builder.ConnectionString = connectionString
      Dim isNew As Boolean = builder.ContainsKey("New") AndAlso CBool(builder("New"))
      builder.Remove("New")
      builder("FailIfMissing") = Not isNew
      Inner = New Mono.Data.Sqlite.SqliteConnection(builder.ConnectionString)
   End Sub

   Public Sub Open()
      Inner.Open()
   End Sub

   Public Sub Close()
      Inner.Close()
   End Sub
End Class

Public Class SQLiteCommand
   Private ReadOnly m_command As Mono.Data.Sqlite.SqliteCommand

   Public Sub New(ByVal commandText As String, ByVal connection As SQLiteConnection)
      m_command = New Mono.Data.Sqlite.SqliteCommand(commandText, connection.Inner)
   End Sub

   Public Function ExecuteNonQuery() As Integer
      Return m_command.ExecuteNonQuery()
   End Function
End Class

Public Class SQLiteDataAdapter
   Private ReadOnly m_adapter As Mono.Data.Sqlite.SqliteDataAdapter

   Public Sub New(ByVal commandText As String, ByVal connection As SQLiteConnection)
      m_adapter = New Mono.Data.Sqlite.SqliteDataAdapter(commandText, connection.Inner)
   End Sub

   Public Function Fill(ByVal dataSet As DataSet) As Integer
      Return m_adapter.Fill(dataSet)
   End Function
End Class
