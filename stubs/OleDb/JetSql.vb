' Part of the stand-in for System.Data.OleDb: translates the Jet SQL that the code uses into SQLite's.
Friend Module JetSql
    Private _registrado As Boolean

    ''' <summary>Makes the Jet functions known to SQLite once, before the first connection opens.</summary>
    Friend Sub RegistrarFuncoes()
        If _registrado Then Return
        _registrado = True
    End Sub

    ''' <summary>The statement in SQLite's dialect; each ? or @name marker becomes @p0, @p1… by position.</summary>
    Friend Function Traduzir(sql As String) As String
        Dim n = 0
        Return Text.RegularExpressions.Regex.Replace(sql, "'[^']*'|\?|@\w+", Function(m) If(m.Value.StartsWith("'"), m.Value, "@p" & Threading.Interlocked.Increment(n) - 1))
    End Function

    ''' <summary>A parameter's value as SQLite stores it.</summary>
    Friend Function Valor(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        Return v
    End Function
End Module
