' Updates one row of CX_CHEQUE from the fields of a CX_CHEQUE object, inside a ReadCommitted
' transaction on the shared connection opened by Conectar. AlterarCX_CHEQUE pairs each column with
' a "?" placeholder only when its value is present. Present means non-blank text, a number above
' zero or a date with a value. It adds the OleDb parameters in that same order, because OleDb
' binds "?" by position, not by name. It then joins the used pairs into the SET clause, runs the
' UPDATE, and commits. On failure it rolls back and rethrows. It always disposes the transaction
' and command and disconnects.
Imports Loguin.DAL.Conexao, Key.Entidades, Extencoes_Solar.Solar.Extencao
Imports System.Data.OleDb

''' <summary>
''' Keeps the transaction and command as instance fields. The Finally block disposes the command and
''' sets it to Nothing, so each instance can run only one update; create a new one per call.
''' </summary>
Public Class Alterar_CX_CHEQUEDao
    Dim _transacao As OleDbTransaction = Nothing
    ''' <summary>
    ''' Must be assigned before AlterarCX_CHEQUE runs. Its text properties are trimmed directly, so
    ''' any that are Nothing raise an error, which ends in rollback.
    ''' </summary>
    Public _CX_CHEQUE As CX_CHEQUE
    Private Command As New OleDbCommand()

    ''' <summary>
    ''' Returns True once the UPDATE has run and committed. Otherwise it throws; it never returns
    ''' False.
    ''' </summary>
    Function AlterarCX_CHEQUE() As Boolean
        'variaveis

        AlterarCX_CHEQUE = False
        Try
            'conectar
            Conectar()

            ' Both the transaction and the command are bound to the connection that Conectar has
            ' just opened.
            _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)

            Command.Connection = connection

            'Iniciar comando
            With Command
                .Connection = connection
                .CommandType = CommandType.Text
                Dim vSQL As String = ""
                Dim Flds As Object = "", Flde As Object = ""
                ' Each row holds a column name with "=" in slot 0, and "?" or "" in slot 1. Rows 0
                ' to 20 are filled in SET order.
                Dim ArrPar(21, 1)

                Dim Loop1 As Integer = 0
                ' Runs exactly once, because the condition is False.
                Do
                    Loop1 = 0
                    Flds = ""
                    Flde = ""
                    ArrPar(Loop1, 0) = "Venda="
                    ' Blank text leaves the column unchanged, so this method cannot clear it. Text
                    ' is trimmed and cut to the column width; for example, a 20-character Venda is
                    ' sent as its first 15 characters.
                    If _CX_CHEQUE.Venda.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.Venda.Trim, 15))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CEmit="
                    ' A zero or negative code counts as absent, so the column keeps its stored
                    ' value and cannot be set to 0 here.
                    If _CX_CHEQUE.CEmit > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.CEmit)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Doc="
                    If _CX_CHEQUE.Doc.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.Doc.Trim, 100))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "DEmis="
                    ' A nullable date without a value leaves the column unchanged.
                    If _CX_CHEQUE.DEmis.HasValue Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.DEmis)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Banco="
                    If _CX_CHEQUE.Banco.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.Banco.Trim, 40))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CCor="
                    If _CX_CHEQUE.CCor.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.CCor.Trim, 10))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Valor="
                    If _CX_CHEQUE.Valor > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.Valor)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Agencia="
                    If _CX_CHEQUE.Agencia.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.Agencia.Trim, 8))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "OBS="
                    If _CX_CHEQUE.OBS.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.OBS.Trim)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ' Desab is written on every call, so the SET clause always has at least this
                    ' one field.
                    ArrPar(Loop1, 0) = "Desab="
                    ArrPar(Loop1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CHEQUE.Desab)
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "NEmit="
                    If _CX_CHEQUE.NEmit.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.NEmit.Trim, 60))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CPort="
                    If _CX_CHEQUE.CPort > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.CPort)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "NPort="
                    If _CX_CHEQUE.NPort.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.NPort.Trim, 40))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CDest="
                    If _CX_CHEQUE.CDest > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.CDest)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "NDest="
                    If _CX_CHEQUE.NDest.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.NDest.Trim, 40))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "DEnv="
                    If _CX_CHEQUE.DEnv.HasValue Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.DEnv)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "DVenc="
                    If _CX_CHEQUE.DVenc.HasValue Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.DVenc)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CVend="
                    If _CX_CHEQUE.CVend > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", _CX_CHEQUE.CVend)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ' ID never gets a placeholder, so it is never in SET. It is used only in the
                    ' WHERE clause.
                    ArrPar(Loop1, 0) = "ID="
                    ArrPar(Loop1, 1) = ""
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "FOTO="
                    If _CX_CHEQUE.FOTO.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.FOTO.ToString.Trim, 255))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "DOCS_VINC="
                    If _CX_CHEQUE.DOCS_VINC.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(_CX_CHEQUE.DOCS_VINC.Trim, 255))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1

                    ' Walks the rows in the same index order in which the parameters were added,
                    ' so the nth "?" in the SQL matches the nth parameter.
                    Loop1 = 0
                    Do
                        If ArrPar(Loop1, 1) <> "" Then
                            Flds = Flds & ArrPar(Loop1, 0) & ArrPar(Loop1, 1) & ","
                        End If
                        Loop1 = Loop1 + 1
                    Loop While Loop1 <= UBound(ArrPar)
                    ' Cuts the trailing comma; for example, "Venda=?,Desab=?," has 16 characters,
                    ' so Left keeps 15 and gives "Venda=?,Desab=?".
                    Loop1 = Flds.ToString.Length - 1
                    If Right(Flds, 1) = "," Then
                        Flds = Left(Flds, Loop1)
                    End If
                Loop While False

                'alterar
                vSQL = "UPDATE CX_CHEQUE SET " & Flds & " Where ID=" & _CX_CHEQUE.ID

                ' The ID value is joined into the SQL text rather than sent as a parameter. It
                ' comes after every SET placeholder, so it does not shift parameter positions.
                .CommandText = vSQL
                .Transaction = _transacao
                ' True means the statement ran and committed; the affected-row count is not
                ' checked, so an ID matching no row still returns True.
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With

            _transacao.Commit()

            Return True
        Catch ex As Exception
            ' Only the message is carried into the new exception; the original exception type and
            ' stack trace are not kept.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            'throw an exception
            Throw New Exception(ex.Message)
        Finally
            If (Not (_transacao) Is Nothing) Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' Runs on success and on failure, which leaves this instance unusable for another
            ' call.
            If (Not (Command) Is Nothing) Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            ' Closes the shared connection after the transaction has been committed or rolled
            ' back.
            Desconectar()
        End Try
    End Function
End Class
