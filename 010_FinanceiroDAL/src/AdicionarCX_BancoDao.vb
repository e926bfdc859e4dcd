' Inserts one CX_BANCO row from the entity held in _CX_BANCO, writing only the columns whose
' values are set. Each method walks the same nineteen fields in a fixed order. For each field that
' qualifies, it records a column name and a "?" placeholder and adds the matching OleDb parameter
' at the same moment, then joins the names and placeholders into an INSERT statement. The
' statement runs inside a ReadCommitted transaction on the shared Conexao connection; it is
' committed on success, rolled back on error, and the connection is closed in every case. The
' synchronous and async methods differ only in how ExecuteNonQuery is run.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL
Imports Extencoes_Solar.Solar.Extencao

''' <summary>
''' Callers set _CX_BANCO and then call one of the two methods. Command is disposed and set to
''' Nothing at the end of either call, so an instance serves a single insert.
''' </summary>
Public Class AdicionarCX_BancoDao
    ''' <summary>
    ''' Opened per call and cleared in Finally, so Catch can test it for Nothing when the failure
    ''' happened before BeginTransaction returned.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' Its string properties are trimmed without a Nothing check, so each one must hold a string;
    ''' otherwise the call throws before any SQL runs, and Catch rethrows that error.
    ''' </summary>
    Public _CX_BANCO As CX_BANCO

    ''' <summary>
    ''' Created once with the instance and released in the Finally of whichever method runs first.
    ''' </summary>
    Private Command As New OleDbCommand

    ''' <summary>
    ''' Returns True only after the commit. Any failure is rethrown rather than returned, so callers
    ''' never receive False.
    ''' </summary>
    Public Function AdicionarCX_BANCO() As Boolean
        Try
            Conexao.Conectar()
            ' Conectar must run first so Conexao.connection is open when the transaction starts;
            ' the command below is bound to this same transaction.
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim strComando As String = ""
                ' Rows 0 to 18 pair a column name (column 0) with either "?" or "" (column 1); ""
                ' marks a column left out of the INSERT, so the database supplies its default. Row
                ' 19 is never assigned.
                Dim Combinac As Object(,) = New Object(19, 1) {}
                Dim primeiro As Integer = 0
                Dim campos As Object = ""
                Dim parametros As Object = ""

                ' OleDb binds "?" parameters by position, not by name. Each AddWithValue must
                ' therefore run in the same order as its row in Combinac; moving a block, or
                ' adding a parameter without its row, shifts every later value into the wrong
                ' column.
                Combinac(0, 0) = "Origem"
                ' Text is trimmed and cut to 100 characters with Left; an all-blank value leaves
                ' the column out instead of storing an empty string.
                If _CX_BANCO.Origem.Trim <> "" Then
                    Combinac(0, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Origem.Trim, 100))
                Else
                    Combinac(0, 1) = ""
                End If
                Combinac(1, 0) = "CDestino"
                ' Numeric fields are written only when greater than zero, so both 0 and negative
                ' values leave the column out.
                If _CX_BANCO.CDestino > 0 Then
                    Combinac(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CDestino)
                Else
                    Combinac(1, 1) = ""
                End If
                Combinac(2, 0) = "Doc"
                If _CX_BANCO.Doc.Trim <> "" Then
                    Combinac(2, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Doc.Trim, 100))
                Else
                    Combinac(2, 1) = ""
                End If
                Combinac(3, 0) = "DEmis"
                ' Date fields are left out when they are Nothing.
                If _CX_BANCO.DEmis IsNot Nothing Then
                    Combinac(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DEmis)
                Else
                    Combinac(3, 1) = ""
                End If
                Combinac(4, 0) = "Natu"
                If _CX_BANCO.Natu.Trim <> "" Then
                    Combinac(4, 1) = "?"
                    ' Only the first character is kept, e.g. " D " trims to "D" and stays "D",
                    ' while "DC" becomes "D".
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Natu.Trim, 1))
                Else
                    Combinac(4, 1) = ""
                End If
                Combinac(5, 0) = "Debito"
                ' A negative Debito is dropped just as zero is, and the same holds for Valor and
                ' Credito below.
                If _CX_BANCO.Debito > 0 Then
                    Combinac(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Debito)
                Else
                    Combinac(5, 1) = ""
                End If
                Combinac(6, 0) = "Valor"
                If _CX_BANCO.Valor > 0 Then
                    Combinac(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Valor)
                Else
                    Combinac(6, 1) = ""
                End If
                Combinac(7, 0) = "Credito"
                If _CX_BANCO.Credito > 0 Then
                    Combinac(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Credito)
                Else
                    Combinac(7, 1) = ""
                End If
                Combinac(8, 0) = "OBS"
                If _CX_BANCO.OBS.Trim <> "" Then
                    Combinac(8, 1) = "?"
                    ' Unlike the other text fields, OBS is trimmed but not cut to a maximum
                    ' length.
                    .Parameters.AddWithValue("?", _CX_BANCO.OBS.Trim)
                Else
                    Combinac(8, 1) = ""
                End If
                Combinac(9, 0) = "Desab"
                ' Desab has no condition, so at least one column is always present and the column
                ' list can never be empty.
                Combinac(9, 1) = "?"
                .Parameters.AddWithValue("?", _CX_BANCO.Desab)
                Combinac(10, 0) = "NDestino"
                If _CX_BANCO.NDestino.Trim <> "" Then
                    Combinac(10, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.NDestino.Trim, 100))
                Else
                    Combinac(10, 1) = ""
                End If
                Combinac(11, 0) = "COrigem"
                If _CX_BANCO.COrigem > 0 Then
                    Combinac(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.COrigem)
                Else
                    Combinac(11, 1) = ""
                End If
                Combinac(12, 0) = "NOrigem"
                If _CX_BANCO.NOrigem.Trim <> "" Then
                    Combinac(12, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.NOrigem.Trim, 100))
                Else
                    Combinac(12, 1) = ""
                End If
                Combinac(13, 0) = "Venda"
                If _CX_BANCO.Venda.Trim <> "" Then
                    Combinac(13, 1) = "?"
                    ' Venda is cut to 50 characters rather than 100.
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Venda.Trim, 50))
                Else
                    Combinac(13, 1) = ""
                End If
                Combinac(14, 0) = "CConta"
                If _CX_BANCO.CConta > 0 Then
                    Combinac(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CConta)
                Else
                    Combinac(14, 1) = ""
                End If
                Combinac(15, 0) = "DComp"
                If _CX_BANCO.DComp IsNot Nothing Then
                    Combinac(15, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DComp)
                Else
                    Combinac(15, 1) = ""
                End If
                Combinac(16, 0) = "DVenc"
                If _CX_BANCO.DVenc IsNot Nothing Then
                    Combinac(16, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DVenc)
                Else
                    Combinac(16, 1) = ""
                End If
                Combinac(17, 0) = "CBco"
                If _CX_BANCO.CBco > 0 Then
                    Combinac(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CBco)
                Else
                    Combinac(17, 1) = ""
                End If
                Combinac(18, 0) = "DMov"
                If _CX_BANCO.DMov IsNot Nothing Then
                    Combinac(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DMov)
                Else
                    Combinac(18, 1) = ""
                End If
                ' Gathers column names in row order. Row 19 holds Nothing, which VB's late-bound
                ' string comparison treats as equal to "", so it is skipped.
                For x As Integer = 0 To 19
                    If Combinac(x, 1) <> "" Then parametros &= Combinac(x, 0) & ","
                Next
                ' Strips the trailing comma. With only Origem and Desab set, parametros is
                ' "Origem,Desab," (13 characters), p is 12, and Left leaves "Origem,Desab".
                Dim p As Integer = parametros.ToString.Length - 1
                If Right(parametros, 1) = "," Then
                    parametros = Left(parametros, p)
                End If
                ' Uses the same row order, so the n-th name lines up with the n-th "?" and the
                ' n-th parameter. In the example above, campos becomes "?,?" after trimming.
                For x As Integer = 0 To 19
                    If Combinac(x, 1) <> "" Then campos &= Combinac(x, 1) & ","
                Next
                p = campos.ToString.Length - 1
                If Right(campos, 1) = "," Then
                    campos = Left(campos, p)
                End If
                ' Only the fixed column-name literals of this class enter the SQL text; every
                ' value travels as a parameter.
                strComando = "INSERT  INTO  CX_BANCO  (" & parametros & ")" & " VALUES (" & campos & ")"
                .CommandText = strComando
                ' The connection has a pending transaction, so the command must be enlisted in it;
                ' the insert then belongs to the Commit or Rollback that follows.
                .Transaction = _transacao

                .ExecuteNonQuery()
                ' Cleared only on success; on failure Finally disposes the whole command instead.
                .Parameters.Clear()
            End With
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            ' Undoes the insert when a later step failed. If BeginTransaction itself failed,
            ' _transacao is still Nothing and there is nothing to roll back.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            ' Only ex.Message is carried over. The original exception type, inner exception and
            ' stack trace are not passed to the caller.
            Throw New Exception(ex.Message)
        Finally
            ' Runs after both success and failure, so the next call always starts with no
            ' transaction.
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' Setting Command to Nothing here is what limits an instance to one call.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Closes the shared connection last, after the transaction and command that use it are
            ' released.
            Conexao.Desconectar()
        End Try
    End Function
    ''' <summary>
    ''' Performs the same insert as AdicionarCX_BANCO with identical column rules, returning True
    ''' after the commit and rethrowing failures the same way; DebuggerStepThrough makes the
    ''' debugger step over its body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Async Function AdicionarCX_BANCOAssinc() As Task(Of Boolean)
        Dim bol_Retorno As Boolean = False
        Try
            Conexao.Conectar()
            ' The transaction is opened on the calling thread before any await, so the command
            ' built below is already enlisted when it runs elsewhere.
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim strComando As String = ""
                Dim Combinac As Object(,) = New Object(19, 1) {} ' cria um array bidimensional
                Dim primeiro As Integer = 0
                Dim campos As Object = ""
                Dim parametros As Object = ""

                Combinac(0, 0) = "Origem"
                If _CX_BANCO.Origem.Trim <> "" Then
                    Combinac(0, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Origem.Trim, 100))
                Else
                    Combinac(0, 1) = ""
                End If
                Combinac(1, 0) = "CDestino"
                If _CX_BANCO.CDestino > 0 Then
                    Combinac(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CDestino)
                Else
                    Combinac(1, 1) = ""
                End If
                Combinac(2, 0) = "Doc"
                If _CX_BANCO.Doc.Trim <> "" Then
                    Combinac(2, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Doc.Trim, 100))
                Else
                    Combinac(2, 1) = ""
                End If
                Combinac(3, 0) = "DEmis"
                If _CX_BANCO.DEmis IsNot Nothing Then
                    Combinac(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DEmis)
                Else
                    Combinac(3, 1) = ""
                End If
                Combinac(4, 0) = "Natu"
                If _CX_BANCO.Natu.Trim <> "" Then
                    Combinac(4, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Natu.Trim, 1))
                Else
                    Combinac(4, 1) = ""
                End If
                Combinac(5, 0) = "Debito"
                If _CX_BANCO.Debito > 0 Then
                    Combinac(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Debito)
                Else
                    Combinac(5, 1) = ""
                End If
                Combinac(6, 0) = "Valor"
                If _CX_BANCO.Valor > 0 Then
                    Combinac(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Valor)
                Else
                    Combinac(6, 1) = ""
                End If
                Combinac(7, 0) = "Credito"
                If _CX_BANCO.Credito > 0 Then
                    Combinac(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Credito)
                Else
                    Combinac(7, 1) = ""
                End If
                Combinac(8, 0) = "OBS"
                If _CX_BANCO.OBS.Trim <> "" Then
                    Combinac(8, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.OBS.Trim)
                Else
                    Combinac(8, 1) = ""
                End If
                Combinac(9, 0) = "Desab"
                Combinac(9, 1) = "?"
                .Parameters.AddWithValue("?", _CX_BANCO.Desab)
                Combinac(10, 0) = "NDestino"
                If _CX_BANCO.NDestino.Trim <> "" Then
                    Combinac(10, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.NDestino.Trim, 100))
                Else
                    Combinac(10, 1) = ""
                End If
                Combinac(11, 0) = "COrigem"
                If _CX_BANCO.COrigem > 0 Then
                    Combinac(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.COrigem)
                Else
                    Combinac(11, 1) = ""
                End If
                Combinac(12, 0) = "NOrigem"
                If _CX_BANCO.NOrigem.Trim <> "" Then
                    Combinac(12, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.NOrigem.Trim, 100))
                Else
                    Combinac(12, 1) = ""
                End If
                Combinac(13, 0) = "Venda"
                If _CX_BANCO.Venda.Trim <> "" Then
                    Combinac(13, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_BANCO.Venda.Trim, 50))
                Else
                    Combinac(13, 1) = ""
                End If
                Combinac(14, 0) = "CConta"
                If _CX_BANCO.CConta > 0 Then
                    Combinac(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CConta)
                Else
                    Combinac(14, 1) = ""
                End If
                Combinac(15, 0) = "DComp"
                If _CX_BANCO.DComp IsNot Nothing Then
                    Combinac(15, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DComp)
                Else
                    Combinac(15, 1) = ""
                End If
                Combinac(16, 0) = "DVenc"
                If _CX_BANCO.DVenc IsNot Nothing Then
                    Combinac(16, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DVenc)
                Else
                    Combinac(16, 1) = ""
                End If
                Combinac(17, 0) = "CBco"
                If _CX_BANCO.CBco > 0 Then
                    Combinac(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CBco)
                Else
                    Combinac(17, 1) = ""
                End If
                Combinac(18, 0) = "DMov"
                If _CX_BANCO.DMov IsNot Nothing Then
                    Combinac(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DMov)
                Else
                    Combinac(18, 1) = ""
                End If
                ' Same name and placeholder joining as the synchronous method; both lists must
                ' keep the row order of the parameters added above.
                For x As Integer = 0 To 19
                    If Combinac(x, 1) <> "" Then parametros &= Combinac(x, 0) & ","
                Next
                Dim p As Integer = parametros.ToString.Length - 1
                If Right(parametros, 1) = "," Then
                    parametros = Left(parametros, p)
                End If
                For x As Integer = 0 To 19
                    If Combinac(x, 1) <> "" Then campos &= Combinac(x, 1) & ","
                Next
                p = campos.ToString.Length - 1
                If Right(campos, 1) = "," Then
                    campos = Left(campos, p)
                End If
                strComando = "INSERT  INTO  CX_BANCO  (" & parametros & ")" & " VALUES (" & campos & ")"
                .CommandText = strComando
                .Transaction = _transacao
                ' ExecuteNonQuery stays synchronous. Task.Run moves it to a thread-pool thread so
                ' the caller is not blocked, and the await resumes before Clear and Commit run.
                Dim t1 = Task.Run(Sub() .ExecuteNonQuery())
                Await t1
                .Parameters.Clear()
            End With
            ' Commit follows the awaited insert, so a failure inside the task surfaces at the
            ' await and reaches Catch before any commit.
            _transacao.Commit()
            _retvalor = True
            bol_Retorno = True
            Return bol_Retorno
        Catch ex As Exception
            ' Same rollback rule as the synchronous method.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' Releases the command as in the synchronous method, leaving this instance unusable
            ' for another insert.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Closes the shared connection after every outcome, including a failed await.
            Conexao.Desconectar()
        End Try
    End Function

End Class
