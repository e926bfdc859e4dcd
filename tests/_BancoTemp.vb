' Until the shared test database helper is merged: makes a fresh SQLite file from schema/BANCO.sql
' and points the connection string at it.
Imports Mono.Data.Sqlite
Public Module BancoTemp
    Public Sub Novo(<Runtime.CompilerServices.CallerFilePath> Optional fonte As String = "")
        Dim arq = IO.Path.Combine(IO.Path.GetTempPath(), "h6_" & Guid.NewGuid().ToString("N") & ".db")
        Dim sql = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(fonte), "..", "schema", "BANCO.sql"))
        sql = String.Join(vbLf, sql.Split(vbLf(0)).Where(Function(l) Not l.TrimStart().StartsWith("--")))
        Using c As New SqliteConnection("Data Source=" & arq)
            c.Open()
            For Each st In sql.Split(";"c).Where(Function(s) s.Trim <> "")
                Using cmd As New SqliteCommand(st.Replace("COUNTER PRIMARY KEY", "INTEGER PRIMARY KEY AUTOINCREMENT"), c)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        StringDeConecao.LinhaDeConexao.Linha = "PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=" & arq
    End Sub
End Module
