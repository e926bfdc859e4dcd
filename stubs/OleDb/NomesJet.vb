' Part of the stand-in for System.Data.OleDb: the column names Jet gives a result.
Friend Module NomesJet
    ''' <summary>
    ''' Fills the table as Jet names its columns: a name the result holds more than once is
    ''' "Table.Column" where it is a table's own column, as "SELECT Areceber.*, Areceber.CClifor AS
    ''' CClifor" gives Areceber.CCliFor beside CClifor; an alias of its own keeps its name.
    ''' </summary>
    Function Preencher(a As SqliteDataAdapter, tabela As DataTable) As Integer
        Dim esquema As DataTable
        Using r = a.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly)
            esquema = r.GetSchemaTable()
        End Using
        Dim antes = tabela.Columns.Count
        Preencher = a.Fill(tabela)
        If antes > 0 OrElse esquema Is Nothing OrElse tabela.Columns.Count <> esquema.Rows.Count Then Return Preencher
        Dim nomes = esquema.Rows.Cast(Of DataRow).Select(Function(c) CStr(c("ColumnName"))).ToList()
        For i = 0 To nomes.Count - 1
            Dim nome = nomes(i), coluna = esquema.Rows(i)("BaseColumnName").ToString, origem = esquema.Rows(i)("BaseTableName").ToString
            Dim vezes = nomes.Where(Function(n) String.Equals(n, nome, StringComparison.OrdinalIgnoreCase)).Count
            If vezes > 1 AndAlso coluna = nome AndAlso origem <> "" Then nome = origem & "." & nome
            If Not tabela.Columns.Contains(nome) Then tabela.Columns(i).ColumnName = nome
        Next
        Return Preencher
    End Function
End Module
