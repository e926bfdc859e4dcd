' Inserts one CX_CAIXA row from the entity in _CX_CAIXA, either synchronously or by running the
' command on a worker thread. Each method opens the connection through Conexao and starts a
' ReadCommitted transaction. It then walks the entity's fields in a fixed order, adding a column
' name and a positional "?" parameter only for fields that hold a usable value, and joins these
' into an INSERT statement. On success the transaction is committed; on any error it is rolled
' back and the message is rethrown. Every exit path releases the transaction and the command and
' disconnects.
Imports Key.Entidades
Imports System.Data.OleDb
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL
Public Class AdicionarCX_CAIXADao
    ''' <summary>
    ''' Kept at instance level so the Catch and Finally blocks can reach the transaction; it is
    ''' reset to Nothing in Finally, which lets Catch skip the rollback when BeginTransaction itself
    ''' failed.
    ''' </summary>
    Dim _transacao As OleDbTransaction = Nothing
    Dim _retvalor As Boolean = False
    ''' <summary>
    ''' Callers must set this entity before calling either insert method. Its string fields must not
    ''' be Nothing, because Trim is called on them directly.
    ''' </summary>
    Public _CX_CAIXA As CX_CAIXA
    ''' <summary>
    ''' Created once per instance, then cancelled, disposed and set to Nothing in Finally. Only the
    ''' first insert call on an instance therefore has a command to use, so a new instance is needed
    ''' per record.
    ''' </summary>
    Dim Command As New OleDbCommand
    ''' <summary>
    ''' Returns True after the commit; failures surface as exceptions rather than a False result.
    ''' </summary>
    Public Function AdicionarCX_CAIXA() As Boolean
        Try
            Conexao.Conectar()
            ' The transaction comes from the connection Conexao just opened, so Conectar must run
            ' first.
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)

            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim insert As String = ""

                ' Each row pairs a column name (index 0) with either "?" when the value is sent or
                ' "" when the column is left out of the insert.
                Dim Campos(,) As Object = New Object(24, 1) {}

                Dim cont As Integer = 0
                ' Typed as Object and combined with &, so the later Right/Left calls work on its
                ' string form.
                Dim NomesCampos As Object = ""

                Dim ValoresParametros As Object = ""


                ' Each block below adds its parameter in the same order as its Campos row. OleDb
                ' binds "?" markers by position only, so moving a block without moving its
                ' AddWithValue would put values in the wrong columns.
                Campos(0, 0) = "Origem1"
                If _CX_CAIXA.Origem1.Trim = "" Then
                    Campos(0, 1) = ""
                Else
                    Campos(0, 1) = "?"
                    ' Text is trimmed and cut to 100 characters; a blank or whitespace-only value
                    ' leaves the column out entirely.
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Origem1.Trim, 100))
                End If
                Campos(1, 0) = "CCliFor"
                ' Zero or negative codes are treated as absent, so the column is omitted rather
                ' than stored as 0.
                If _CX_CAIXA.CCliFor > 0 Then
                    Campos(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCliFor)
                Else
                    Campos(1, 1) = ""
                End If
                Campos(2, 0) = "Doc"
                If _CX_CAIXA.Doc.Trim = "" Then
                    Campos(2, 1) = ""
                Else
                    Campos(2, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Doc.Trim, 100))
                End If
                Campos(3, 0) = "DEmis"
                ' IsDate accepts a Date or a string that converts to one; anything else, including
                ' an unparsable string, drops the column.
                If IsDate(_CX_CAIXA.DEmis) Then
                    Campos(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DEmis)
                Else
                    Campos(3, 1) = ""
                End If
                Campos(4, 0) = "Natu"
                If _CX_CAIXA.Natu.Trim = "" Then
                    Campos(4, 1) = ""
                Else
                    Campos(4, 1) = "?"
                    ' Only the first character of the trimmed text is stored, e.g. "Debit" is sent
                    ' as "D".
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Natu.Trim, 1))
                End If
                Campos(5, 0) = "Debito"
                ' Nothing means no value, so the column is skipped. A non-Nothing zero is still
                ' sent here, unlike Valor below.
                If _CX_CAIXA.Debito IsNot Nothing Then
                    Campos(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Debito)
                Else
                    Campos(5, 1) = ""
                End If
                Campos(6, 0) = "Valor"
                ' A Valor of zero or below is left out of the insert, not written as 0.
                If _CX_CAIXA.Valor > 0 Then
                    Campos(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Valor)
                Else
                    Campos(6, 1) = ""
                End If
                Campos(7, 0) = "Credito"
                If _CX_CAIXA.Credito IsNot Nothing Then
                    Campos(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Credito)
                Else
                    Campos(7, 1) = ""
                End If
                Campos(8, 0) = "OBS"
                If _CX_CAIXA.OBS.Trim = "" Then
                    Campos(8, 1) = ""
                Else
                    Campos(8, 1) = "?"
                    ' OBS is trimmed but not shortened, unlike the other text fields.
                    .Parameters.AddWithValue("?", _CX_CAIXA.OBS.Trim)
                End If
                Campos(9, 0) = "Desab"
                ' Desab is always sent. That guarantees at least one column, so the INSERT never
                ' has an empty column list.
                Campos(9, 1) = "?"
                .Parameters.AddWithValue("?", _CX_CAIXA.Desab)
                Campos(10, 0) = "SaldoDisponivelEncerramento"
                If _CX_CAIXA.SaldoDisponivelEncerramento IsNot Nothing Then
                    Campos(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoDisponivelEncerramento)
                Else
                    Campos(10, 1) = ""
                End If
                Campos(11, 0) = "SaldoTotalEncerramento"
                If _CX_CAIXA.SaldoTotalEncerramento IsNot Nothing Then
                    Campos(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoTotalEncerramento)
                Else
                    Campos(11, 1) = ""
                End If
                Campos(12, 0) = "SaldoAbertura"
                If _CX_CAIXA.SaldoAbertura IsNot Nothing Then
                    Campos(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoAbertura)
                Else
                    Campos(12, 1) = ""
                End If
                Campos(13, 0) = "Status"
                If _CX_CAIXA.Status.Trim = "" Then
                    Campos(13, 1) = ""
                Else
                    Campos(13, 1) = "?"
                    ' Status is cut to 50 characters, and Forma and Tipo below to 20.
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Status.Trim, 50))
                End If
                Campos(14, 0) = "CUsuario"
                If _CX_CAIXA.CUsuario > 0 Then
                    Campos(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CUsuario)
                Else
                    Campos(14, 1) = ""
                End If
                Campos(15, 0) = "Forma"
                If _CX_CAIXA.Forma.Trim = "" Then
                    Campos(15, 1) = ""
                Else
                    Campos(15, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Forma.Trim, 20))
                End If
                Campos(16, 0) = "Tipo"
                If _CX_CAIXA.Tipo.Trim = "" Then
                    Campos(16, 1) = ""
                Else
                    Campos(16, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Tipo.Trim, 20))
                End If
                Campos(17, 0) = "CDestino"
                If _CX_CAIXA.CDestino > 0 Then
                    Campos(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CDestino)
                Else
                    Campos(17, 1) = ""
                End If
                Campos(18, 0) = "CCx"
                If _CX_CAIXA.CCx > 0 Then
                    Campos(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCx)
                Else
                    Campos(18, 1) = ""
                End If
                Campos(19, 0) = "HMOv"
                If _CX_CAIXA.HMOv.Trim = "" Then
                    Campos(19, 1) = ""
                Else
                    Campos(19, 1) = "?"
                    ' HMOv is sent as trimmed text with no date or length check.
                    .Parameters.AddWithValue("?", _CX_CAIXA.HMOv.Trim)
                End If
                Campos(20, 0) = "DMOv"
                If IsDate(_CX_CAIXA.DMOv) Then
                    Campos(20, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DMOv)
                Else
                    Campos(20, 1) = ""
                End If
                Campos(21, 0) = "DComp"
                If IsDate(_CX_CAIXA.DComp) Then
                    Campos(21, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DComp)
                Else
                    Campos(21, 1) = ""
                End If
                Campos(22, 0) = "DVenc"
                If IsDate(_CX_CAIXA.DVenc) Then
                    Campos(22, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DVenc)
                Else
                    Campos(22, 1) = ""
                End If
                Campos(23, 0) = "CCOnta"
                ' Val reads the leading number, so "12abc" passes as 12. The original CCOnta
                ' value, not the parsed number, is what gets sent.
                If Val(_CX_CAIXA.CCOnta) > 0 Then
                    Campos(23, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCOnta)
                Else
                    Campos(23, 1) = ""
                End If

                ' Builds the column list from the rows marked "?", keeping the same order in which
                ' parameters were added.
                For i = 0 To 24
                    If Campos(i, 1) <> "" Then
                        NomesCampos = NomesCampos & Campos(i, 0) & ","
                    End If
                Next
                ' Strips the trailing comma. For example, with Origem1, Valor and Desab set,
                ' "Origem1,Valor,Desab," has length 20, so cont is 19 and Left keeps
                ' "Origem1,Valor,Desab".
                cont = NomesCampos.ToString.Length - 1
                If Right(NomesCampos, 1) = "," Then

                    NomesCampos = Left(NomesCampos, cont)
                End If

                ' Builds a matching "?" list; it always has exactly as many markers as there are
                ' parameters and listed columns, e.g. "?,?,?" for the three-column example above.
                For i = 0 To 24
                    If Campos(i, 1) <> "" Then
                        ValoresParametros = ValoresParametros & Campos(i, 1) & ","
                    End If
                Next
                cont = ValoresParametros.ToString.Length - 1
                If Right(ValoresParametros, 1) = "," Then

                    ValoresParametros = Left(ValoresParametros, cont)
                End If

                ' Only fixed column names and "?" markers reach the SQL text. Entity values travel
                ' solely as parameters.
                insert = "INSERT  INTO  CX_CAIXA  (" & NomesCampos & ")" & " VALUES (" & ValoresParametros & ")"

                .CommandText = insert

                ' OleDb requires a command on a connection with a pending local transaction to
                ' carry that transaction, otherwise ExecuteNonQuery throws.
                .Transaction = _transacao
                .ExecuteNonQuery()

                ' Clears the parameter list after the insert so the collection does not keep this
                ' row's values.
                .Parameters.Clear()
            End With
            ' The commit runs only after ExecuteNonQuery succeeds; any exception before this point
            ' goes to the rollback in Catch.
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            ' _transacao is still Nothing if Conectar or BeginTransaction failed, so the rollback
            ' is skipped in that case.
            If _transacao IsNot Nothing Then
                _transacao.Rollback()
            End If
            ' Callers receive a plain Exception carrying only the original message; the original
            ' exception type and stack trace are not passed on.
            Throw New Exception(ex.Message)
        Finally

            ' Runs on success and on failure; disposing after Commit or Rollback only releases the
            ' transaction object.
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' Cancel and Dispose free the command, and setting it to Nothing is why later calls on
            ' this instance have no command.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' The connection is closed on every path, so nothing here keeps it open between calls.
            Conexao.Desconectar()

        End Try

    End Function


    ''' <summary>
    ''' Follows the same steps and rules as AdicionarCX_CAIXA, including the column order, the
    ''' omission rules and the Catch/Finally handling. The only difference is that the insert runs
    ''' inside Task.Run and is awaited.
    ''' </summary>
    Public Async Function AdicionarCX_CAIXAAssinc() As Task(Of Boolean)
        Try
            Conexao.Conectar()
            ' As in the synchronous method, the transaction is begun on the caller's thread before
            ' any awaiting happens.
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)

            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim insert As String = ""

                Dim Campos(,) As Object = New Object(24, 1) {}

                Dim cont As Integer = 0
                Dim NomesCampos As Object = ""

                Dim ValoresParametros As Object = ""


                ' The column blocks must stay in step with those in AdicionarCX_CAIXA, and each
                ' must keep its parameter added right after its Campos row is marked, so the
                ' positional binding matches.
                Campos(0, 0) = "Origem1"
                If _CX_CAIXA.Origem1.Trim = "" Then
                    Campos(0, 1) = ""
                Else
                    Campos(0, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Origem1.Trim, 100))
                End If
                Campos(1, 0) = "CCliFor"
                If _CX_CAIXA.CCliFor > 0 Then
                    Campos(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCliFor)
                Else
                    Campos(1, 1) = ""
                End If
                Campos(2, 0) = "Doc"
                If _CX_CAIXA.Doc.Trim = "" Then
                    Campos(2, 1) = ""
                Else
                    Campos(2, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Doc.Trim, 100))
                End If
                Campos(3, 0) = "DEmis"
                If IsDate(_CX_CAIXA.DEmis) Then
                    Campos(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DEmis)
                Else
                    Campos(3, 1) = ""
                End If
                Campos(4, 0) = "Natu"
                If _CX_CAIXA.Natu.Trim = "" Then
                    Campos(4, 1) = ""
                Else
                    Campos(4, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Natu.Trim, 1))
                End If
                Campos(5, 0) = "Debito"
                If _CX_CAIXA.Debito IsNot Nothing Then
                    Campos(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Debito)
                Else
                    Campos(5, 1) = ""
                End If
                Campos(6, 0) = "Valor"
                If _CX_CAIXA.Valor > 0 Then
                    Campos(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Valor)
                Else
                    Campos(6, 1) = ""
                End If
                Campos(7, 0) = "Credito"
                If _CX_CAIXA.Credito IsNot Nothing Then
                    Campos(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Credito)
                Else
                    Campos(7, 1) = ""
                End If
                Campos(8, 0) = "OBS"
                If _CX_CAIXA.OBS.Trim = "" Then
                    Campos(8, 1) = ""
                Else
                    Campos(8, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.OBS.Trim)
                End If
                Campos(9, 0) = "Desab"
                Campos(9, 1) = "?"
                .Parameters.AddWithValue("?", _CX_CAIXA.Desab)
                Campos(10, 0) = "SaldoDisponivelEncerramento"
                If _CX_CAIXA.SaldoDisponivelEncerramento IsNot Nothing Then
                    Campos(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoDisponivelEncerramento)
                Else
                    Campos(10, 1) = ""
                End If
                Campos(11, 0) = "SaldoTotalEncerramento"
                If _CX_CAIXA.SaldoTotalEncerramento IsNot Nothing Then
                    Campos(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoTotalEncerramento)
                Else
                    Campos(11, 1) = ""
                End If
                Campos(12, 0) = "SaldoAbertura"
                If _CX_CAIXA.SaldoAbertura IsNot Nothing Then
                    Campos(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoAbertura)
                Else
                    Campos(12, 1) = ""
                End If
                Campos(13, 0) = "Status"
                If _CX_CAIXA.Status.Trim = "" Then
                    Campos(13, 1) = ""
                Else
                    Campos(13, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Status.Trim, 50))
                End If
                Campos(14, 0) = "CUsuario"
                If _CX_CAIXA.CUsuario > 0 Then
                    Campos(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CUsuario)
                Else
                    Campos(14, 1) = ""
                End If
                Campos(15, 0) = "Forma"
                If _CX_CAIXA.Forma.Trim = "" Then
                    Campos(15, 1) = ""
                Else
                    Campos(15, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Forma.Trim, 20))
                End If
                Campos(16, 0) = "Tipo"
                If _CX_CAIXA.Tipo.Trim = "" Then
                    Campos(16, 1) = ""
                Else
                    Campos(16, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Tipo.Trim, 20))
                End If
                Campos(17, 0) = "CDestino"
                If _CX_CAIXA.CDestino > 0 Then
                    Campos(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CDestino)
                Else
                    Campos(17, 1) = ""
                End If
                Campos(18, 0) = "CCx"
                If _CX_CAIXA.CCx > 0 Then
                    Campos(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCx)
                Else
                    Campos(18, 1) = ""
                End If
                Campos(19, 0) = "HMOv"
                If _CX_CAIXA.HMOv.Trim = "" Then
                    Campos(19, 1) = ""
                Else
                    Campos(19, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.HMOv.Trim)
                End If
                Campos(20, 0) = "DMOv"
                If IsDate(_CX_CAIXA.DMOv) Then
                    Campos(20, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DMOv)
                Else
                    Campos(20, 1) = ""
                End If
                Campos(21, 0) = "DComp"
                If IsDate(_CX_CAIXA.DComp) Then
                    Campos(21, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DComp)
                Else
                    Campos(21, 1) = ""
                End If
                Campos(22, 0) = "DVenc"
                If IsDate(_CX_CAIXA.DVenc) Then
                    Campos(22, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DVenc)
                Else
                    Campos(22, 1) = ""
                End If
                Campos(23, 0) = "CCOnta"
                If Val(_CX_CAIXA.CCOnta) > 0 Then
                    Campos(23, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCOnta)
                Else
                    Campos(23, 1) = ""
                End If

                ' Same column-list and trailing-comma handling as the synchronous method. Desab
                ' keeps the list from being empty.
                For i = 0 To 24
                    If Campos(i, 1) <> "" Then
                        NomesCampos = NomesCampos & Campos(i, 0) & ","
                    End If
                Next
                cont = NomesCampos.ToString.Length - 1
                If Right(NomesCampos, 1) = "," Then

                    NomesCampos = Left(NomesCampos, cont)
                End If

                For i = 0 To 24
                    If Campos(i, 1) <> "" Then
                        ValoresParametros = ValoresParametros & Campos(i, 1) & ","
                    End If
                Next
                cont = ValoresParametros.ToString.Length - 1
                If Right(ValoresParametros, 1) = "," Then

                    ValoresParametros = Left(ValoresParametros, cont)
                End If

                insert = "INSERT  INTO  CX_CAIXA  (" & NomesCampos & ")" & " VALUES (" & ValoresParametros & ")"

                .CommandText = insert

                .Transaction = _transacao

                ' ExecuteNonQuery is still a blocking call; Task.Run only moves it to a
                ' thread-pool thread. The lines after the Await run as a continuation once the
                ' insert finishes or throws, and any exception it raises reaches the Catch block
                ' below.
                Await Task.Run(Sub() .ExecuteNonQuery())

                .Parameters.Clear()
            End With
            ' The commit runs only after the awaited insert has completed without error, so the
            ' row and the commit stay in one transaction.
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            If _transacao IsNot Nothing Then
                _transacao.Rollback()
            End If
            ' As in the synchronous method, the awaiting caller receives a plain Exception with
            ' only the original message.
            Throw New Exception(ex.Message)
        Finally

            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' This disconnect runs after the awaited work has finished, so the connection stays
            ' open for the whole insert.
            Conexao.Desconectar()

        End Try

    End Function
End Class
