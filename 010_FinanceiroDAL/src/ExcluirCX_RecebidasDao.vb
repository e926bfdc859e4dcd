' Deletes rows from CX_RECEBIDAS selected either by ID or by a Doc prefix, taken from the entity
' the caller must assign to _CX_Recebidas before calling. When only Doc is given, the method first
' looks up matching receivables through ObterrelacaoContasRecebidasDao and refuses to delete if
' none come back. The WHERE clause is built from a name/placeholder matrix and runs in its own
' ReadCommitted transaction on the shared Conexao connection. Errors roll back and reach the
' caller as a plain Exception carrying the original message.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL

Public Class ExcluirCX_RecebidasDao

    Public _CX_Recebidas As CX_RECEBIDAS
    Dim _transacao As OleDbTransaction = Nothing
    Dim resultado As Boolean = False
    Dim Command As New OleDbCommand

    Public Function ExcluirCX_Recebidas() As Boolean
        ExcluirCX_Recebidas = False
        ' With neither a Doc nor a positive ID there is nothing to select by, so the method
        ' returns False without touching the database.
        If _CX_Recebidas.Doc.Trim = "" AndAlso Val(_CX_Recebidas.ID) <= 0 Then
            Return False
        End If

        If _CX_Recebidas.Doc.Trim <> "" AndAlso (_CX_Recebidas.ID <= 0 OrElse _CX_Recebidas.ID = Nothing) Then 'Ao mudar documento ID Não Existe!!!!
            Dim PodeExcl As Boolean = False
            Dim dt As New ObterrelacaoContasRecebidasDao
            ' The trimmed Doc is passed as the search text together with fixed filter values, and
            ' deletion goes ahead only if at least one row is returned.
            Dim AchouDataTable As DataTable = dt.ObterrelacaoContasRecebidas(0, "", _CX_Recebidas.Doc.Trim, Nothing, Nothing, 0, "", "", Nothing, Nothing, Nothing, 0, "S", "S", "", "", "", 0, "DVenc", 0, Nothing, 0, "", Nothing, Nothing, False, "", 0, "")
            If AchouDataTable.Rows.Count > 0 Then
                PodeExcl = True
            End If
            dt = Nothing

            If PodeExcl = False Then
                'Não e Possivel Deletar
                Return False
            End If
        End If

        Try


            With Command
                Conexao.Conectar()
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
                Command.Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim Matriz(2, 1)
                Dim Contador As Integer = 0
                Dim Valores As Object = ""

                Matriz(0, 0) = "Doc Like "
                If _CX_Recebidas.Doc.Trim <> "" Then
                    Matriz(0, 1) = "@Doc"
                    ' Appending % makes this a prefix match: Doc "123" selects every row whose Doc
                    ' starts with 123, such as 1234.
                    .Parameters.Add("@Doc", OleDbType.Char).Value = _CX_Recebidas.Doc.Trim & "%"
                Else
                    Matriz(0, 1) = ""
                End If

                ' A positive ID takes precedence. The Doc criterion is blanked and its parameter
                ' removed, so the WHERE holds only ID and the one remaining parameter matches the
                ' one placeholder.
                If _CX_Recebidas.ID > 0 Then
                    Matriz(0, 1) = "" 'Para Nao Entrar no For Next
                    If .Parameters.Contains("@Doc") Then .Parameters.RemoveAt("@Doc")
                End If

                Matriz(1, 0) = "ID="
                If _CX_Recebidas.ID > 0 Then
                    Matriz(1, 1) = "@ID"
                    .Parameters.Add("@ID", OleDbType.Integer).Value = _CX_Recebidas.ID
                Else
                    Matriz(1, 1) = ""
                End If

                ' Example: Doc "123" with ID 0 yields WHERE Doc Like @Doc, while Doc "123" with ID
                ' 7 yields WHERE ID=@ID. Row 2 of the matrix is never filled and is skipped.
                For i As Integer = 0 To 2
                    If Matriz(i, 1) <> "" Then
                        Contador = Contador + 1
                        Valores &= Matriz(i, 0) & Matriz(i, 1) & " And "
                    End If
                Next

                If Valores.ToString() <> "" Then
                    ' Dropping the last five characters removes the trailing " And " left by the
                    ' loop.
                    Valores = "WHERE " & Left(Valores, Len(Valores) - 5) '5 Por Causa do " And "
                End If

                If Valores.ToString() = "" AndAlso Contador <= 0 Then
                    ExcluirCX_Recebidas = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbCrLf & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim QRY As String = "Delete  from CX_RECEBIDAS " & Valores
                .CommandText = QRY


                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
                _transacao.Commit()
            End With
            ExcluirCX_Recebidas = True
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
