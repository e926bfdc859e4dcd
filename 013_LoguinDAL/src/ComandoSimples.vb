Imports System.Data.OleDb

''' <summary>
''' One statement of a data-access class, run in the pattern of the others: connect, bind the
''' values in order as @p0, @p1, …, run writes inside a ReadCommitted transaction that is rolled
''' back on error, and disconnect. Nothing (or an empty Nullable) is bound as DBNull.
''' </summary>
Public Module ComandoSimples
    ''' <summary>Returns the number of rows the statement touched.</summary>
    Public Function Executar(ByVal sql As String, ByVal ParamArray valores() As Object) As Integer
        Dim transacao As OleDbTransaction = Nothing
        Dim Command As New OleDbCommand
        Try
            Conexao.Conectar()
            transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Preparar(Command, sql, valores)
            Command.Transaction = transacao
            Dim linhas As Integer = Command.ExecuteNonQuery()
            transacao.Commit()
            Return linhas
        Catch ex As Exception
            If transacao IsNot Nothing Then transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If transacao IsNot Nothing Then transacao.Dispose()
            Command.Dispose()
            Conexao.Desconectar()
        End Try
    End Function

    Public Function Consultar(ByVal sql As String, ByVal ParamArray valores() As Object) As DataTable
        Dim Command As New OleDbCommand
        Try
            Conexao.Conectar()
            Preparar(Command, sql, valores)
            Dim tabela As New DataTable
            Using da As New OleDbDataAdapter(Command)
                da.Fill(tabela)
            End Using
            Return tabela
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            Command.Dispose()
            Conexao.Desconectar()
        End Try
    End Function

    Private Sub Preparar(ByVal Command As OleDbCommand, ByVal sql As String, ByVal valores() As Object)
        Command.Connection = Conexao.connection
        Command.CommandType = CommandType.Text
        Command.CommandText = sql
        For i As Integer = 0 To valores.Length - 1
            Command.Parameters.AddWithValue("@p" & i, If(valores(i), DBNull.Value))
        Next
    End Sub
End Module
