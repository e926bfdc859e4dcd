' Deletes AReceber rows for the record in _Areceber, either by exact ID or, when no positive ID is
' set, by a Doc prefix that ObterRelacaoContasAReceberDao must first confirm. ExcluirAReceber and
' ExcluirAReceberAsinc follow the same steps: validate, check that the document exists, open the
' shared Conexao connection, and begin a ReadCommitted transaction. They then build the WHERE
' clause, delete, commit or roll back, dispose, and disconnect. The only difference is that the
' asynchronous version runs ExecuteNonQuery on a thread-pool task. Both share the Command and
' _transacao fields, so one instance should run only one of them, once.
Imports Key.Entidades
Imports Loguin.DAL
Imports System.Data.OleDb

Public Class ExcluirAReceberDao
    ''' <summary>
    ''' Read by both methods; Doc must not be Nothing because it is trimmed before anything else.
    ''' </summary>
    Public _Areceber As AReceber
    Dim _transacao As OleDbTransaction = Nothing
    Dim resultado As Boolean = False
    ''' <summary>
    ''' Set to Nothing in the Finally of whichever method runs first, so a later call on the same
    ''' instance fails when it reaches Command.Connection.
    ''' </summary>
    Dim Command As New OleDbCommand

    Public Function ExcluirAReceber() As Boolean

        Dim Retorno As Boolean = False

        If _Areceber.Doc.Trim = "" AndAlso _Areceber.ID <= 0 Then Return False

        If _Areceber.Doc.Trim <> "" AndAlso (_Areceber.ID <= 0 Or _Areceber.ID = 0) Then

            Dim Myret As Boolean = False

            Dim dao As New ObterRelacaoContasAReceberDao
            ' Only the trimmed Doc varies in this lookup. Any returned row counts as proof that
            ' the document exists; otherwise the method returns False without connecting for the
            ' delete.
            Dim Dt As DataTable = dao.ObterRelacaoContasAReceber(0, "", _Areceber.Doc.Trim, Nothing, Nothing, 0, "", "", Nothing, Nothing, Nothing, 0, "S", "S", "", "", "", 0, "DVenc", 0, Nothing, 0, "", False, "", "", True, 0, 0, 0, 0, True, False, Nothing, False)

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

                Dim Myfiltro(2, 1)
                Dim myAux As Integer = 0
                Dim SQLFiltro As Object = ""

                Myfiltro(0, 0) = "Doc Like "
                If _Areceber.Doc.Trim <> "" Then
                    Myfiltro(0, 1) = "@Doc"
                    ' Doc "A10" is bound as "A10%", so the LIKE also removes "A100" or "A10-2".
                    .Parameters.Add("@Doc", OleDbType.Char).Value = _Areceber.Doc.Trim & "%"
                Else
                    Myfiltro(0, 1) = ""
                End If

                ' When both values are supplied, the ID wins. The Doc placeholder is cleared and
                ' its parameter removed, so no unused positional parameter is left for OleDb.
                If _Areceber.ID > 0 Then
                    Myfiltro(0, 1) = ""
                    If .Parameters.Contains("@Doc") Then .Parameters.RemoveAt("@Doc")
                End If

                Myfiltro(1, 0) = "ID="
                If _Areceber.ID > 0 Then
                    Myfiltro(1, 1) = "@ID"
                    .Parameters.Add("@ID", OleDbType.Char).Value = _Areceber.ID
                Else
                    Myfiltro(1, 1) = ""
                End If

                ' Only rows 0 and 1 are ever set. Row 2 stays Nothing, which VB compares as equal
                ' to "", so it adds nothing to the filter.
                For i As Integer = 0 To 2
                    If Myfiltro(i, 1) <> "" Then
                        myAux = myAux + 1
                        SQLFiltro += Myfiltro(i, 0) & Myfiltro(i, 1) & " And "
                    End If
                Next i

                If SQLFiltro.ToString <> "" Then

                    ' Len - 5 removes the trailing " And ": for example, "Doc Like @Doc And "
                    ' becomes "WHERE Doc Like @Doc".
                    SQLFiltro = "WHERE " & Left(SQLFiltro, Len(SQLFiltro) - 5)
                End If


                ' Guards against an unfiltered Delete that would clear AReceber; the early returns
                ' above normally keep this from triggering.
                If SQLFiltro.ToString = "" AndAlso myAux <= 0 Then
                    Retorno = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbNewLine & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim SqlDelete As String = "Delete  from AReceber " & SQLFiltro

                .CommandText = SqlDelete
                .Transaction = _transacao

                .ExecuteNonQuery()

                .Parameters.Clear()

                _transacao.Commit()

            End With

            Retorno = True
            Return Retorno

        Catch ex As Exception
            ' No rollback is attempted if the failure came before BeginTransaction. The rethrow
            ' keeps only the message and drops the original type and stack trace.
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
    ''' <summary>
    ''' Same validation, filter and transaction handling as ExcluirAReceber. Callers must Await it,
    ''' and the Finally disconnects only after the awaited delete and the commit have finished.
    ''' </summary>
    Public Async Function ExcluirAReceberAsinc() As Task(Of Boolean)

        Dim Retorno As Boolean = False

        If _Areceber.Doc.Trim = "" AndAlso _Areceber.ID <= 0 Then Return False

        If _Areceber.Doc.Trim <> "" AndAlso (_Areceber.ID <= 0 Or _Areceber.ID = 0) Then

            Dim Myret As Boolean = False

            Dim dao As New ObterRelacaoContasAReceberDao
            ' This lookup is synchronous, so it blocks the caller before the first Await is
            ' reached.
            Dim Dt As DataTable = dao.ObterRelacaoContasAReceber(0, "", _Areceber.Doc.Trim, Nothing, Nothing, 0, "", "", Nothing, Nothing, Nothing, 0, "S", "S", "", "", "", 0, "DVenc", 0, Nothing, 0, "", False, "", "", True, 0, 0, 0, 0, True, False, Nothing, False)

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

                Dim Myfiltro(2, 1)
                Dim myAux As Integer = 0
                Dim SQLFiltro As Object = ""

                Myfiltro(0, 0) = "Doc Like "
                If _Areceber.Doc.Trim <> "" Then
                    Myfiltro(0, 1) = "@Doc"
                    .Parameters.Add("@Doc", OleDbType.Char).Value = _Areceber.Doc.Trim & "%"
                Else
                    Myfiltro(0, 1) = ""
                End If

                If _Areceber.ID > 0 Then
                    Myfiltro(0, 1) = ""
                    If .Parameters.Contains("@Doc") Then .Parameters.RemoveAt("@Doc")
                End If

                Myfiltro(1, 0) = "ID="
                If _Areceber.ID > 0 Then
                    Myfiltro(1, 1) = "@ID"
                    .Parameters.Add("@ID", OleDbType.Char).Value = _Areceber.ID
                Else
                    Myfiltro(1, 1) = ""
                End If

                For i As Integer = 0 To 2
                    If Myfiltro(i, 1) <> "" Then
                        myAux = myAux + 1
                        SQLFiltro += Myfiltro(i, 0) & Myfiltro(i, 1) & " And "
                    End If
                Next i

                If SQLFiltro.ToString <> "" Then

                    SQLFiltro = "WHERE " & Left(SQLFiltro, Len(SQLFiltro) - 5)
                End If


                If SQLFiltro.ToString = "" AndAlso myAux <= 0 Then
                    Retorno = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbNewLine & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim SqlDelete As String = "Delete  from AReceber " & SQLFiltro

                .CommandText = SqlDelete
                .Transaction = _transacao

                ' The blocking OleDb call is moved to the thread pool. An exception raised inside
                ' the lambda resurfaces at the Await and is handled by the Catch below, which
                ' rolls the transaction back.
                Await Task.Run(Sub() .ExecuteNonQuery())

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
