' Stands in for System.Data.OleDb.OleDbDataAdapter: fills through SQLite's adapter.
Public Class OleDbDataAdapter
    Implements IDisposable

    Public Property SelectCommand As OleDbCommand
    Public Property InsertCommand As OleDbCommand
    Public Property UpdateCommand As OleDbCommand

    Public Sub New()
    End Sub

    Public Sub New(comando As OleDbCommand)
        SelectCommand = comando
    End Sub

    Public Sub New(sql As String, conexao As OleDbConnection)
        SelectCommand = New OleDbCommand(sql, conexao)
    End Sub

    Public Function Fill(tabela As DataTable) As Integer
        Using a As New SqliteDataAdapter(SelectCommand.ParaSqlite())
            Return Preencher(a, tabela)
        End Using
    End Function

    Public Function Fill(dados As DataSet) As Integer
        Using a As New SqliteDataAdapter(SelectCommand.ParaSqlite())
            Return a.Fill(dados)
        End Using
    End Function

    Public Function Update(tabela As DataTable) As Integer
        Using a As New SqliteDataAdapter()
            a.InsertCommand = InsertCommand?.ParaSqlite()
            a.UpdateCommand = UpdateCommand?.ParaSqlite()
            Return a.Update(tabela)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
