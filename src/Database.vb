Namespace Passwordstate

    ''' <summary>The SQLite database of the connection string "Reports"; its first use creates the tables.</summary>
    Public Class Database

        ''' <summary>Binds the values as @p0, @p1, ...</summary>
        Public Shared Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Reports").ConnectionString)
                connection.Open()
                Using command As New SqliteCommand("SELECT count(*) FROM sqlite_master", connection)
                    ' An empty sqlite_master means a file with no tables, so the schema script
                    ' runs once, before the first query; a database holding any object skips it.
                    If command.ExecuteScalar() = 0 Then
                        command.CommandText = IO.File.ReadAllText(Hosting.HostingEnvironment.MapPath("~/App_Data/schema.sql"))
                        command.ExecuteNonQuery()
                    End If
                    command.CommandText = sql
                    For i As Integer = 0 To values.Length - 1
                        command.Parameters.AddWithValue("@p" & i, values(i))
                    Next
                    Dim table As New DataTable()
                    ' Load reads every row into memory before the Using blocks close the
                    ' connection, so the table stays usable after return; UPDATE, INSERT and
                    ' DELETE give an empty table.
                    table.Load(command.ExecuteReader())
                    Return table
                End Using
            End Using
        End Function
    End Class
End Namespace
