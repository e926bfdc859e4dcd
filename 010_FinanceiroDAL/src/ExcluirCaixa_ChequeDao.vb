' Deletes CX_CHEQUE rows that match every filter set in _CX_CHEQUE: a substring match on Doc, an
' exact ID and an exact CEmit. There is no existence lookup and no early return; the delete is
' refused only when all three filters are empty. The work runs in a ReadCommitted transaction on
' the shared Conexao connection, committed on success and rolled back on failure.
Imports Key.Entidades
Imports Loguin.DAL
Imports System.Data.OleDb

Public Class ExcluirCaixa_ChequeDao
    Public _CX_CHEQUE As CX_CHEQUE
    Dim _transacao As OleDbTransaction = Nothing
    Dim resultado As Boolean = False
    ''' <summary>
    ''' Cleared in the Finally, so the instance supports one call.
    ''' </summary>
    Dim Command As New OleDbCommand

    Public Function ExcluirCaixa_Cheque() As Boolean

        Dim Retorno As Boolean = False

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
                If _CX_CHEQUE.Doc.Trim <> "" Then
                    Myfiltro(0, 1) = "@DOC"
                    ' The value is wrapped in % on both sides, so Doc "12" matches any document
                    ' containing "12", such as "A120".
                    .Parameters.Add("@DOC", OleDbType.Char).Value = "%" & _CX_CHEQUE.Doc.Trim & "%"
                Else
                    Myfiltro(0, 1) = ""
                End If

                Myfiltro(1, 0) = "ID="
                ' ID does not replace Doc here; when both are set, the two filters are combined
                ' with And.
                If _CX_CHEQUE.ID > 0 Then
                    Myfiltro(1, 1) = "@Id"
                    .Parameters.Add("@Id", OleDbType.Integer).Value = _CX_CHEQUE.ID
                Else
                    Myfiltro(1, 1) = ""
                End If

                Myfiltro(2, 0) = "CEmit="
                If _CX_CHEQUE.CEmit > 0 Then
                    Myfiltro(2, 1) = "@CEmit"
                    .Parameters.Add("@CEmit", OleDbType.Integer).Value = _CX_CHEQUE.CEmit
                Else
                    Myfiltro(2, 1) = ""
                End If

                ' Example: Doc "12" and CEmit 4 give "WHERE Doc Like @DOC And CEmit=@CEmit". The
                ' parameters were added in the same order, which is the order OleDb binds them.
                For i As Integer = 0 To 3
                    If Myfiltro(i, 1) <> "" Then
                        myAux = myAux + 1
                        SQLFiltro += Myfiltro(i, 0) & Myfiltro(i, 1) & " And "
                    End If
                Next i

                If SQLFiltro.ToString <> "" Then
                    SQLFiltro = "WHERE " & Left(SQLFiltro, Len(SQLFiltro) - 5)
                End If

                ' When Doc, ID and CEmit are all empty, the method throws so that no unfiltered
                ' delete runs; the Catch then rolls back.
                If SQLFiltro.ToString = "" AndAlso myAux <= 0 Then
                    Retorno = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbNewLine & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim SqlDelete As String = "Delete  from CX_CHEQUE " & SQLFiltro

                .CommandText = SqlDelete
                .Transaction = _transacao

                .ExecuteNonQuery()

                .Parameters.Clear()

                _transacao.Commit()

            End With

            Retorno = True
            Return Retorno

        Catch ex As Exception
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
