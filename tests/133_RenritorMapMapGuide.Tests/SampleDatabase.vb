Partial Public Class MapInterfaceTests

    ''' <summary>A fresh copy of the product's sample database.</summary>
    Friend Shared Function SampleDatabase() As String
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "map133.db")
        IO.File.Delete(file)
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & file)
            connection.Open()
            Using command As Data.IDbCommand = connection.CreateCommand()
                ' One statement a command: Mono's SQLite provider now and then misparses the rest of a long script.
                For Each statement As String In IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "renritor.sql")).Split(New String() {";" & vbLf}, StringSplitOptions.None)
                    If Not statement.Split(ChrW(10)).Any(Function(line) line.Trim().Length > 0 AndAlso Not line.TrimStart().StartsWith("--")) Then Continue For
                    command.CommandText = statement
                    command.ExecuteNonQuery()
                Next
            End Using
        End Using
        Return file
    End Function

End Class
