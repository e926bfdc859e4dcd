' Deletes CX_BANCO rows matched by a combination of a Doc prefix, an ID and a COrigem value held
' in _CX_BANCO. The delete runs inside a ReadCommitted transaction on the shared Conexao
' connection. When Doc is given without a positive ID, ObterRelacaoCX_BancoDao is queried first,
' and the method returns False if that listing is empty. A positive ID still overrides Doc, while
' COrigem is ANDed onto whichever of those remains.
Imports Key.Entidades
Imports Loguin.DAL
Imports System.Data.OleDb

Public Class ExcluirCX_BancoDao
    Public _CX_BANCO As CX_BANCO
    Dim _transacao As OleDbTransaction = Nothing
    Dim resultado As Boolean = False
    ''' <summary>
    ''' Disposed and cleared in the Finally, so each instance handles a single call.
    ''' </summary>
    Dim Command As New OleDbCommand

    Public Function ExcluirCX_Banco() As Boolean

        Dim Retorno As Boolean = False


        ' There is no early return for an empty Doc with no ID; in that case COrigem alone may
        ' select the rows, or the throw further down stops the delete.
        If _CX_BANCO.Doc.Trim <> "" AndAlso (_CX_BANCO.ID <= 0 Or _CX_BANCO.ID = 0) Then

            Dim Myret As Boolean = False
            Dim dao As New ObterRelacaoCX_BancoDao
            Dim Dt As DataTable = dao.ObterRelacaoCX_Banco("", 0, _CX_BANCO.Doc.Trim, Nothing, Nothing, "DVenc", 0, "", "", 0, 0, "", 0, "", "", 0, False, "", 0, 0, "", "", "", False, "", "")

            If Dt.Rows.Count > 0 Then
                Myret = True
            End If

            dao = Nothing

            If Myret = False Then Return False

        End If


        Try
            With Command
                Conexao.Conectar()
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
                Command.Connection = Conexao.connection

                .CommandType = CommandType.Text

                Dim Myfiltro(3, 1)
                Dim myAux As Integer = 0
                Dim SQLFiltro As Object = ""

                Myfiltro(0, 0) = "Doc Like "
                If _CX_BANCO.Doc.Trim <> "" Then
                    Myfiltro(0, 1) = "@DOC"
                    ' Prefix match: Doc "77" is bound as "77%".
                    .Parameters.Add("@DOC", OleDbType.Char).Value = _CX_BANCO.Doc.Trim & "%"
                Else
                    Myfiltro(0, 1) = ""
                End If

                If _CX_BANCO.ID > 0 Then
                    Myfiltro(0, 1) = ""
                    If .Parameters.Contains("@DOC") Then .Parameters.RemoveAt("@DOC")
                End If

                Myfiltro(1, 0) = "ID="
                If _CX_BANCO.ID > 0 Then
                    Myfiltro(1, 1) = "@Id"
                    .Parameters.Add("@Id", OleDbType.Integer).Value = _CX_BANCO.ID
                Else
                    Myfiltro(1, 1) = ""
                End If

                Myfiltro(2, 0) = "COrigem="
                ' Example: with ID 5 and COrigem 2, the text becomes "ID=@Id And
                ' COrigem=@COrigem". The parameters were added in that same order, which matters
                ' because OleDb binds them by position, not by name.
                If _CX_BANCO.COrigem > 0 Then
                    Myfiltro(2, 1) = "@COrigem"
                    .Parameters.Add("@COrigem", OleDbType.Integer).Value = _CX_BANCO.COrigem
                Else
                    Myfiltro(2, 1) = ""
                End If

                ' Rows 0 to 2 can be filled. Row 3 is always Nothing and is skipped.
                For i As Integer = 0 To 3
                    If Myfiltro(i, 1) <> "" Then
                        myAux = myAux + 1
                        SQLFiltro += Myfiltro(i, 0) & Myfiltro(i, 1) & " And "
                    End If
                Next i

                If SQLFiltro.ToString <> "" Then

                    SQLFiltro = "WHERE " & Left(SQLFiltro, Len(SQLFiltro) - 5)
                End If


                ' If Doc, ID and COrigem are all empty, nothing reaches the WHERE clause. The
                ' method throws instead of deleting every CX_BANCO row, and the Catch rolls back
                ' the transaction that was already started.
                If SQLFiltro.ToString = "" AndAlso myAux <= 0 Then
                    Retorno = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbNewLine & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim SqlDelete As String = "Delete  from CX_BANCO " & SQLFiltro

                .CommandText = SqlDelete
                .Transaction = _transacao

                .ExecuteNonQuery()

                .Parameters.Clear()

                _transacao.Commit()

            End With

            Retorno = True
            Return Retorno

        Catch ex As Exception
            ' The rethrown exception carries only the message.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try

    End Function

End Class
