' Updates the CX_RECIBO row whose DOC equals the given Doc, using string arguments plus four
' optional amounts. The method works like the check update: each non-blank, valid-date or positive
' value gets a "column=?" pair. It is added as an OleDb parameter in the same order. The pairs are
' joined into the SET clause, and Doc is bound last for the WHERE clause. Everything runs in one
' ReadCommitted transaction, which commits on success. On error it rolls back and rethrows. The
' command and transaction are disposed and the connection closed in every case.
Imports Loguin.DAL.Conexao
Imports Key.Entidades, Extencoes_Solar.Solar.Extencao
Imports System.Data.OleDb

Public Class Alterar_ReciboDao
    Dim _transacao As OleDbTransaction = Nothing
    Public _Bco As Bco
    Private Command As New OleDbCommand()


    ''' <summary>
    ''' Each text argument is trimmed directly, so none may be Nothing. The optional amounts default
    ''' to 0, which leaves their columns unchanged when a caller omits them.
    ''' </summary>
    Function Alterar_Recibo(Doc As String, Tipo As String, Data As String, CEmit As String, NClifor As String, CPF As String, Ende As String, Valor As String, Cheque As String, Banco As String, Agencia As String, Extenso As String, Ref As String _
                            , Optional juros As Double = 0, Optional descontos As Double = 0, Optional despesas As Double = 0, Optional valor1 As Double = 0) As Boolean
        'variaveis

        Alterar_Recibo = False
        Try
            'conectar
            Conectar()

            _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)

            Command.Connection = connection

            'Iniciar comando
            With Command
                .Connection = connection
                .CommandType = CommandType.Text
                Dim vSQL As String = ""
                Dim Flds As Object = "", Flde As Object = ""
                Dim ArrPar(17, 1)

                Dim Loop1 As Integer = 0
                Do
                    Loop1 = 0
                    Flds = ""
                    Flde = ""
                    ArrPar(Loop1, 0) = "Doc="
                    ' Doc is both a column to set and the row key. When non-blank it is sent
                    ' untrimmed and uncut, which is different from the other text fields.
                    If Doc.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Doc)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Tipo="
                    If Tipo.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(Tipo.Trim, 1))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Demis="
                    ' The date is sent as the original string, and only when IsDate accepts it;
                    ' text that is not a date leaves Demis unchanged.
                    If IsDate(Data) Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Data)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CEmit="
                    ' Val reads leading digits, so "12abc" passes as 12. The original string, not
                    ' the number, is what gets bound.
                    If Val(CEmit) > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", CEmit)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "NClifor="
                    ' The blank test uses the trimmed text, but the value sent is the untrimmed
                    ' text cut to 50 characters.
                    If NClifor.ToString.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(NClifor.ToString, 50))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "CPF="
                    If CPF.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(CPF.Trim, 18))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ' The column name is bracketed so that End is not read as an SQL keyword.
                    ArrPar(Loop1, 0) = "[End]="
                    If Ende.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(Ende.Trim, 200))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Cheque="
                    If Cheque.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(Cheque.Trim, 7))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Banco="
                    If Banco.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(Banco.Trim, 30))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Agencia="
                    If Agencia.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Left(Agencia.Trim, 6))
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Extenso="
                    If Extenso.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Extenso.Trim)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Ref="
                    If Ref.Trim <> "" Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Ref.Trim)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "Valor="
                    ' Valor is a String compared with 0 as a number; blank or non-numeric text
                    ' leaves the column unchanged. The string itself is what gets sent.
                    If IsNumeric(Valor) AndAlso Valor > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", Valor)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1

                    ' The SQL order here is juros, despesas, descontos, which differs from the
                    ' argument order. Placeholders and parameters are still added together, so
                    ' they stay aligned.
                    ArrPar(Loop1, 0) = "juros="
                    If juros > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", juros)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "despesas="
                    If despesas > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", despesas)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "descontos="
                    If descontos > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", descontos)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1
                    ArrPar(Loop1, 0) = "valor1="
                    If valor1 > 0 Then
                        ArrPar(Loop1, 1) = "?"
                        .Parameters.AddWithValue("?", valor1)
                    Else
                        ArrPar(Loop1, 1) = ""
                    End If
                    Loop1 = Loop1 + 1

                    Loop1 = 0
                    Do
                        ' Rows are read in the order in which their parameters were added; rows
                        ' with "" add nothing to the SET clause.
                        If ArrPar(Loop1, 1) <> "" Then
                            Flds = Flds & ArrPar(Loop1, 0) & ArrPar(Loop1, 1) & ","
                        End If
                        Loop1 = Loop1 + 1
                    Loop While Loop1 <= UBound(ArrPar)
                    ' Cuts the trailing comma; for example, "Tipo=?,Ref=?," has 13 characters, so
                    ' Left keeps 12 and gives "Tipo=?,Ref=?".
                    Loop1 = Flds.ToString.Length - 1
                    If Right(Flds, 1) = "," Then
                        Flds = Left(Flds, Loop1)
                    End If
                Loop While False

                'alterar
                vSQL = "UPDATE  CX_RECIBO SET " & Flds & " Where DOC=?"
                ' Doc is added after all SET parameters because the WHERE "?" is the last
                ' placeholder in the SQL.
                .Parameters.AddWithValue("?", Doc)

                .CommandText = vSQL
                .Transaction = _transacao
                ' The affected-row count is ignored, so a Doc matching no receipt still commits
                ' and returns True.
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With

            _transacao.Commit()

            Return True
        Catch ex As Exception
            ' Rolls back before rethrowing; only the message of the original exception is kept.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            'throw an exception
            Throw New Exception(ex.Message)
        Finally
            If (Not (_transacao) Is Nothing) Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' The command is disposed and set to Nothing, so this instance cannot run
            ' Alterar_Recibo a second time.
            If (Not (Command) Is Nothing) Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Desconectar()
        End Try
    End Function
End Class
