' Stands in for System.Data.OleDb.OleDbCommand: the Jet SQL is translated for SQLite (JetSql) and
' the parameters are bound by position.
Public Class OleDbCommand
    Implements IDisposable

    Public Property Connection As OleDbConnection
    Public Property Transaction As OleDbTransaction
    Public Property CommandText As String = ""
    Public Property CommandType As CommandType = CommandType.Text
    Public ReadOnly Property Parameters As New OleDbParameterCollection

    Public Sub New()
    End Sub

    Public Sub New(sql As String, conexao As OleDbConnection)
        CommandText = sql
        Connection = conexao
    End Sub

    ''' <summary>The SQLite command that runs this one now.</summary>
    Friend Function ParaSqlite() As SqliteCommand
        Dim c As New SqliteCommand(JetSql.Traduzir(CommandText), Connection.Banco)
        If Transaction IsNot Nothing AndAlso Transaction.Banco.Connection IsNot Nothing Then c.Transaction = Transaction.Banco
        For i = 0 To Parameters.Count - 1
            With c.Parameters.AddWithValue("@p" & i, JetSql.DataDeTexto(Parameters(i).Value))
                .SourceColumn = Parameters(i).SourceColumn
                .SourceVersion = Parameters(i).SourceVersion
                .SourceColumnNullMapping = Parameters(i).SourceColumnNullMapping
            End With
        Next
        Return c
    End Function

    Public Function ExecuteReader() As OleDbDataReader
        Return New OleDbDataReader(ParaSqlite().ExecuteReader())
    End Function

    Public Function ExecuteNonQuery() As Integer
        Return ParaSqlite().ExecuteNonQuery()
    End Function

    Public Function ExecuteNonQueryAsync() As Task(Of Integer)
        Return Task.FromResult(ExecuteNonQuery())
    End Function

    Public Sub Cancel()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
