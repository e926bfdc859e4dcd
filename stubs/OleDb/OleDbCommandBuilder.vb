' Stands in for System.Data.OleDb.OleDbCommandBuilder: SQLite's builder writes the commands for the
' adapter's query. Made without a DataAdapter, like the real one, it cannot build a command.
Public Class OleDbCommandBuilder
    Private ReadOnly adaptador As OleDbDataAdapter

    Public Sub New(Optional adaptador As OleDbDataAdapter = Nothing)
        Me.adaptador = adaptador
    End Sub

    Public Function GetInsertCommand() As OleDbCommand
        Return Gerar(Function(b) b.GetInsertCommand())
    End Function

    Public Function GetUpdateCommand() As OleDbCommand
        Return Gerar(Function(b) b.GetUpdateCommand())
    End Function

    ''' <summary>The command SQLite's builder writes, each parameter tied to its column.</summary>
    Private Function Gerar(escrever As Func(Of SqliteCommandBuilder, SqliteCommand)) As OleDbCommand
        If adaptador Is Nothing Then Throw New InvalidOperationException("The DataAdapter property has not been set.")
        Dim conexao = adaptador.SelectCommand.Connection
        If conexao.State <> ConnectionState.Open Then conexao.Open()
        Using a As New SqliteDataAdapter(adaptador.SelectCommand.ParaSqlite()), b As New SqliteCommandBuilder(a)
            Dim sqlite = escrever(b)
            Dim comando As New OleDbCommand(sqlite.CommandText, conexao)
            For Each p As SqliteParameter In sqlite.Parameters
                comando.Parameters.Add(New OleDbParameter With {.ParameterName = p.ParameterName, .SourceColumn = p.SourceColumn, .SourceVersion = p.SourceVersion, .SourceColumnNullMapping = p.SourceColumnNullMapping})
            Next
            Return comando
        End Using
    End Function
End Class
