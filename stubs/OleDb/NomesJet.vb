' Part of the stand-in for System.Data.OleDb: the column names Jet gives a result.
Friend Module NomesJet
    ''' <summary>
    ''' Jet names a column that the result holds more than once "Table.Column" where it is a table's
    ''' own column, as "SELECT Areceber.*, Areceber.CClifor AS CClifor" gives Areceber.CCliFor
    ''' beside CClifor; an alias of its own keeps its name. esquema is SQLite's schema table.
    ''' </summary>
    Function Nomes(esquema As DataTable) As String()
        Dim sqlite = esquema.Rows.Cast(Of DataRow).Select(Function(c) CStr(c("ColumnName"))).ToArray()
        Dim jet = CType(sqlite.Clone(), String())
        For i = 0 To sqlite.Length - 1
            Dim nome = sqlite(i), coluna = esquema.Rows(i)("BaseColumnName").ToString, origem = esquema.Rows(i)("BaseTableName").ToString
            Dim vezes = sqlite.Count(Function(n) String.Equals(n, nome, StringComparison.OrdinalIgnoreCase))
            If vezes > 1 AndAlso coluna = nome AndAlso origem <> "" Then jet(i) = origem & "." & nome
        Next
        Return jet
    End Function

    ''' <summary>Fills a new table through the adapter with the names Jet gives its columns.</summary>
    Function Preencher(a As SqliteDataAdapter, tabela As DataTable) As Integer
        Dim esquema As DataTable
        Using r = a.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly)
            esquema = r.GetSchemaTable()
        End Using
        Dim antes = tabela.Columns.Count
        Preencher = a.Fill(tabela)
        If antes > 0 OrElse esquema Is Nothing OrElse tabela.Columns.Count <> esquema.Rows.Count Then Return Preencher
        Dim jet = Nomes(esquema)
        For i = 0 To jet.Length - 1
            If Not tabela.Columns.Contains(jet(i)) Then tabela.Columns(i).ColumnName = jet(i)
        Next
    End Function
End Module
