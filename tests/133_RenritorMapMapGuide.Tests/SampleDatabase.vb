Partial Public Class MapInterfaceTests

    ''' <summary>A fresh copy of the product's sample database.</summary>
    Friend Shared Function SampleDatabase() As String
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "map133.db")
        IO.File.Delete(file)
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & file)
            connection.Open()
            Using command As Data.IDbCommand = connection.CreateCommand()
                command.CommandText = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "renritor.sql"))
                command.ExecuteNonQuery()
            End Using
        End Using
        Return file
    End Function

End Class
