' Part of the stand-in for System.Data.OleDb: translates the Jet SQL that the code uses into SQLite's.
' Dates are kept as text 'yyyy-MM-dd HH:mm:ss' (the form in which SQLite's provider binds a Date),
' which SQLite compares in date order and gives back as DateTime from DATETIME columns.
Friend Module JetSql
    Private _registrado As Boolean
    Private ReadOnly Trocas As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"[", "("}, {"].", ")"}, {";", ""}, {"now", "Now()"}, {"left", "JetLeft"}}

    ''' <summary>Makes the Jet functions (JetFuncoes) known to SQLite once, before the first connection opens.</summary>
    Friend Sub RegistrarFuncoes()
        If _registrado Then Return
        For Each t In GetType(JetSql).Assembly.GetTypes()
            If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso Not t.IsAbstract Then SqliteFunction.RegisterFunction(t)
        Next
        _registrado = True
    End Sub

    ''' <summary>The statement in SQLite's dialect; each ? or @name marker becomes @p0, @p1… by position.</summary>
    Friend Function Traduzir(sql As String) As String
        Dim n = 0
        Dim s = Regex.Replace(sql, "(\+\s*)?'(?:[^']|'')*'(\s*\+)?|#[^#]+#|\?|@\w+(?:\.\w+)*|\bnow\b(?!\s*\()|\bleft(?=\s*\()|\[(\w+)\.(\w+)\]|\[(?=\s*SELECT\b)|\]\.(?=\s*AS\b)|;",
            Function(m)
                Dim v = m.Value
                If v.StartsWith("'") AndAlso v.EndsWith("'") Then Return "'" & DataDeTexto(v.Substring(1, v.Length - 2)) & "'"
                If v.StartsWith("'") OrElse v.StartsWith("+") Then Return Regex.Replace(v, "^\+|\+$", "||") ' Jet joins text with +
                If v.StartsWith("#") Then Return "'" & Texto(Date.Parse(v.Trim("#"c), Globalization.CultureInfo.InvariantCulture)) & "'"
                If v = "?" OrElse v.StartsWith("@") Then
                    n += 1
                    Return "@p" & (n - 1)
                End If
                If m.Groups(3).Success Then Return "[" & m.Groups(3).Value & "].[" & m.Groups(4).Value & "]"
                Return Trocas(v)
            End Function, RegexOptions.IgnoreCase).Trim()

        ' UPDATE (SELECT TOP n … FROM t …) AS a SET a.x = … changes the rows that the query picks.
        Dim u = Regex.Match(s, "^UPDATE\s*\(\s*SELECT\s+(?:TOP\s+(\d+)\s+)?.*?\bFROM\s+(\w+)(.*)\)\s*AS\s+\w+\s+SET\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If u.Success Then s = $"UPDATE {u.Groups(2)} SET {u.Groups(4)} WHERE rowid IN (SELECT rowid FROM {u.Groups(2)}{u.Groups(3)}{If(u.Groups(1).Success, " LIMIT " & u.Groups(1).Value, "")})"
        ' SQLite's SET takes the column without its table.
        If s.StartsWith("UPDATE", StringComparison.OrdinalIgnoreCase) Then s = Regex.Replace(s, "(\bSET\s+|,\s*)\w+\.(\w+\s*=[^=])", "$1$2", RegexOptions.IgnoreCase)

        ' Jet's Between takes its two bounds in either order; SQLite's needs the lower one first.
        Const limite = "('(?:[^']|'')*'|@p\d+|-?[\w.]+)"
        s = Regex.Replace(s, "\bBETWEEN\s+" & limite & "\s+AND\s+" & limite, "BETWEEN min($1,$2) AND max($1,$2)", RegexOptions.IgnoreCase)

        s = Apelidos(s)
        Dim top = Regex.Match(s, "^SELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s", RegexOptions.IgnoreCase)
        If top.Success Then s = "SELECT " & top.Groups(1).Value & s.Substring(top.Length) & " LIMIT " & top.Groups(2).Value
        If Regex.IsMatch(s, "^(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then s = Ddl(s)
        ' Jet refuses an INSERT that names a column twice; SQLite would keep the first value.
        Dim colunas = Regex.Match(s, "^INSERT\s+INTO\s+\S+\s*\(([^)]*)\)", RegexOptions.IgnoreCase).Groups(1).Value.Split(","c).Select(Function(c) c.Trim(" "c, "["c, "]"c).ToUpper())
        If colunas.Distinct().Count() < colunas.Count() Then Throw New InvalidOperationException("Duplicate output destination.")
        Return s
    End Function

    ''' <summary>Jet lets a column of a SELECT list use the name of an earlier one; SQLite needs its expression.</summary>
    Private Function Apelidos(s As String) As String
        Return Regex.Replace(s, "\bSELECT\b(.*?)\bFROM\b",
            Function(m)
                Dim itens As New List(Of String), lista = m.Groups(1).Value, nivel = 0, inicio = 0
                For i = 0 To lista.Length - 1
                    nivel += If(lista(i) = "("c, 1, If(lista(i) = ")"c, -1, 0))
                    If lista(i) = ","c AndAlso nivel = 0 Then
                        itens.Add(lista.Substring(inicio, i - inicio))
                        inicio = i + 1
                    End If
                Next
                itens.Add(lista.Substring(inicio))
                For i = 1 To itens.Count - 1
                    For j = 0 To i - 1
                        Dim a = Regex.Match(itens(j), "^(.*)\bAS\s+(\w+)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                        If a.Success Then itens(i) = Regex.Replace(itens(i), "(?<![.\w])" & a.Groups(2).Value & "\b(?!\s*$)", "(" & a.Groups(1).Value & ")", RegexOptions.IgnoreCase)
                    Next
                Next
                Return "SELECT" & String.Join(",", itens) & "FROM"
            End Function, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End Function

    ''' <summary>Jet's column types and ALTER TABLE forms in SQLite's terms.</summary>
    Private Function Ddl(s As String) As String
        Dim alterar = Regex.Match(s, "^ALTER\s+TABLE\s+(\S+)\s+(ADD|ALTER)\s+(?:COLUMN\s+)?(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ' A SQLite column takes values of any type and size, so a changed type or size needs no change.
        If alterar.Success AndAlso alterar.Groups(2).Value.ToUpper() = "ALTER" Then Return "SELECT 0"
        ' SQLite adds one column per statement.
        If alterar.Success Then s = String.Join(";", Regex.Split(alterar.Groups(3).Value, ",(?![^(]*\))").Select(Function(c) $"ALTER TABLE {alterar.Groups(1)} ADD COLUMN {c.Trim()}"))
        s = Regex.Replace(s, "\b(COUNTER(\s+PRIMARY\s+KEY)?|AUTOINCREMENT)\b", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        ' A Jet Yes/No field is never Null: it is False until set.
        s = Regex.Replace(s, "\b(YESNO|BIT)\b", "BOOLEAN DEFAULT 0", RegexOptions.IgnoreCase)
        ' Jet compares text without regard to case.
        Return Regex.Replace(s, "\b(?:TEXT|MEMO)\b(\s*\(\s*\d+\s*\))?", "TEXT$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
    End Function

    ' A date given as text (e.g. '06/30/2030' or '15/12/2026': in the locale's order first, as Jet
    ' reads it) in the form dates are kept in; anything else as it is.
    Friend Function DataDeTexto(v As Object) As Object
        Dim d As Date
        If TypeOf v Is String AndAlso Regex.IsMatch(v, "^\d{1,2}/\d{1,2}/\d{4}( \d{1,2}:\d{2}(:\d{2})?)?$") AndAlso
            (Date.TryParse(v, d) OrElse Date.TryParse(v, New Globalization.CultureInfo("pt-BR"), Globalization.DateTimeStyles.None, d)) Then Return Texto(d)
        Return v
    End Function

    Friend Function Texto(d As Date) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function
End Module
