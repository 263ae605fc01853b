' Gives thin SQLite access: each call opens its own connection to the named database file, runs
' one statement built by string formatting, and closes the connection before returning. Errors are
' swallowed, so callers get Nothing from Select and no signal from Delete.
Imports Finisar.SQLite

Class SQLiteHelper

    ''' <summary>
    ''' New=False opens an existing database rather than creating one. The caller must close the
    ''' returned connection.
    ''' </summary>
    Public Shared Function Open(ByVal file As String) As SQLiteConnection
        Dim szconn As String = String.Format("Data Source={0};New=False;Version=3", file)
        Dim conn As SQLiteConnection
        conn = New SQLiteConnection(szconn)
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Fields are joined with ", ", so ("db", "t", "a", "b") runs SELECT a, b FROM t. Table and
    ''' field names go in verbatim. Returns a disconnected DataTable, or Nothing on any failure or
    ''' when no table comes back.
    ''' </summary>
    Public Shared Function [Select](ByVal file As String, ByVal table As String, ByVal ParamArray fields As String()) As DataTable
        Dim conn As SQLiteConnection = Nothing
        [Select] = Nothing
        Try
            conn = [Open](file)
            Dim sql As String
            Dim columns As String = ""
            For i As Integer = 0 To fields.Length - 1
                columns &= fields(i)
                If i < fields.Length - 1 Then
                    columns &= ", "
                End If
            Next

            Dim query As String = "SELECT {0} FROM {1}"
            sql = String.Format(query, columns, table)
            Dim da As SQLiteDataAdapter = New SQLiteDataAdapter(sql, conn)
            Dim ds As DataSet = New DataSet
            da.Fill(ds)

            If ds.Tables.Count > 0 Then
                [Select] = ds.Tables(0)
            End If

        Catch
        End Try
        If conn IsNot Nothing Then
            Try
                conn.Close()
            Catch
            End Try
        End If
    End Function

    Public Shared Sub DeleteAll(ByVal file As String, ByVal table As String)
        Delete(file, table, "")
    End Sub

    ''' <summary>
    ''' A Nothing, empty or whitespace id keeps the WHERE 1=1 form and deletes every row. Otherwise
    ''' id is placed unquoted, so "5" yields DELETE FROM t WHERE id=5.
    ''' </summary>
    Public Shared Sub Delete(ByVal file As String, ByVal table As String, ByVal id As String)
        Dim conn As SQLiteConnection = Nothing
        Try
            conn = [Open](file)
            Dim sql As String

            Dim deleteQuery As String = "DELETE FROM {0} WHERE 1=1"
            Dim deleteWhereId As String = "DELETE FROM {0} WHERE id={1}"

            sql = String.Format(deleteQuery, table)
            If id IsNot Nothing AndAlso id.Trim.Length > 0 Then
                sql = String.Format(deleteWhereId, table, id)
            End If

            Dim command As SQLiteCommand = New SQLiteCommand(sql, conn)
            command.ExecuteNonQuery()

        Catch
        End Try
        If conn IsNot Nothing Then
            Try
                conn.Close()
            Catch
            End Try
        End If
    End Sub

End Class
