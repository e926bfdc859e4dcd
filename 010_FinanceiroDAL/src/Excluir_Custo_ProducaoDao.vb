' Deletes the CUSTOS_DE_PRODUCAO row with the given ID in its own ReadCommitted transaction on the
' shared Conexao connection. The WHERE clause comes from a name/placeholder matrix. An ID of zero
' or less leaves the clause empty, and the method then throws instead of running a DELETE with no
' WHERE clause. Errors roll back and reach the caller as a plain Exception with the original
' message.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL

Public Class Excluir_Custo_ProducaoDao

    Dim _transacao As OleDbTransaction = Nothing
    Dim resultado As Boolean = False
    Dim Command As New OleDbCommand

    Public Function Excluir_Custo_Producao(id As Integer) As Boolean
        Excluir_Custo_Producao = False

        Try

            With Command
                Conexao.Conectar()
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
                Command.Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim Matriz(1, 1)
                Dim Contador As Integer = 0
                Dim Valores As Object = ""

                Matriz(0, 0) = "ID = "
                If Val(id) > 0 Then
                    Matriz(0, 1) = "@ID"
                    ' OleDb fills the placeholders of a text command by position, so this single
                    ' parameter supplies @ID whatever name it is added under.
                    .Parameters.Add("@Doc", OleDbType.Integer).Value = id
                Else
                    Matriz(0, 1) = ""
                End If
                ' Example: id 8 gives "Delete  from CUSTOS_DE_PRODUCAO WHERE ID = @ID" with the
                ' value 8 bound. Row 1 of the matrix is never filled and is skipped.
                For i As Integer = 0 To 1
                    If Matriz(i, 1) <> "" Then
                        Contador = Contador + 1
                        Valores &= Matriz(i, 0) & Matriz(i, 1) & " And "
                    End If
                Next

                If Valores.ToString() <> "" Then
                    Valores = "WHERE " & Left(Valores, Len(Valores) - 5) '5 Por Causa do " And "
                End If

                ' Reached only when id is zero or less. The Catch below rolls back and rethrows
                ' this message.
                If Valores.ToString() = "" AndAlso Contador <= 0 Then
                    Excluir_Custo_Producao = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbCrLf & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim QRY As String = "Delete  from CUSTOS_DE_PRODUCAO " & Valores
                .CommandText = QRY

                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
                _transacao.Commit()
            End With

            Excluir_Custo_Producao = True
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' The command is disposed and the field cleared, so each instance serves one call;
            ' create a new instance for each deletion.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function



End Class
