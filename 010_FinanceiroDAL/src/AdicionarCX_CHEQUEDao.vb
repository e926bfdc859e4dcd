' Inserts one cheque row from the CX_CHEQUE entity into the CX_CHEQUE table through OleDb, inside
' a ReadCommitted transaction on the shared Conexao connection. AdicionarCX_CHEQUE pairs each
' column name with a "?" placeholder only when the field has a value, adding the matching
' positional parameter at the same moment, then joins the kept names and placeholders into the
' INSERT. Blank strings, non-positive numbers and null dates are left out of the statement. The
' caller must set _CX_CHEQUE first, and because Finally disposes the command and sets it to
' Nothing, each instance can run the insert once.
Option Explicit On
Imports Key.Entidades
Imports Loguin.DAL
Imports System.Data.OleDb

Imports System.Windows.Forms
Imports System.Data
Imports Extencoes_Solar
Public Class AdicionarCX_CHEQUEDao
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' Must be set before AdicionarCX_CHEQUE runs, and its string fields are trimmed, so they must
    ''' not be Nothing.
    ''' </summary>
    Public _CX_CHEQUE As Key.Entidades.CX_CHEQUE
    Private Command As New OleDbCommand
    Public Function AdicionarCX_CHEQUE() As Boolean
        AdicionarCX_CHEQUE = False
        Try
            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)

            With command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = 1
                Dim SQL As String = ""
                ' Rows 0 to 19 hold a column name in slot 0 and "?" or "" in slot 1; the loops
                ' below also visit row 20, which is never filled.
                Dim VAR(20, 1)
                Dim conta As Integer = 0
                Dim v1 As Object = ""
                Dim v2 As Object = ""
                ' Parameters are added in row order, matching the order the placeholders are
                ' joined in, which OleDb positional "?" binding needs. Strings are trimmed and cut
                ' to a width, so a 20-character Venda keeps its first 15.
                VAR(0, 0) = "Venda" : If _CX_CHEQUE.Venda.Trim = "" = False Then VAR(0, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.Venda.Trim, 15)) Else VAR(0, 1) = ""
                VAR(1, 0) = "CEmit" : If _CX_CHEQUE.CEmit > 0 Then VAR(1, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.CEmit) Else VAR(1, 1) = ""
                VAR(2, 0) = "Doc" : If _CX_CHEQUE.Doc.Trim = "" = False Then VAR(2, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.Doc.Trim, 100)) Else VAR(2, 1) = ""
                VAR(3, 0) = "DEmis" : If _CX_CHEQUE.DEmis.HasValue Then VAR(3, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.DEmis) Else VAR(3, 1) = ""
                VAR(4, 0) = "Banco" : If _CX_CHEQUE.Banco.Trim = "" = False Then VAR(4, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.Banco.Trim, 40)) Else VAR(4, 1) = ""
                VAR(5, 0) = "CCor" : If _CX_CHEQUE.CCor.Trim = "" = False Then VAR(5, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.CCor.Trim, 10)) Else VAR(5, 1) = ""
                ' A Valor of zero or less is omitted rather than stored.
                VAR(6, 0) = "Valor" : If _CX_CHEQUE.Valor > 0.0 Then VAR(6, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.Valor) Else VAR(6, 1) = ""
                VAR(7, 0) = "Agencia" : If _CX_CHEQUE.Agencia.Trim = "" = False Then VAR(7, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.Agencia.Trim, 8)) Else VAR(7, 1) = ""
                ' OBS is trimmed but not cut to a width, unlike the other strings.
                VAR(8, 0) = "OBS" : If _CX_CHEQUE.OBS.Trim = "" = False Then VAR(8, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.OBS.Trim) Else VAR(8, 1) = ""
                ' Desab is the one column that is always sent, whatever its value.
                VAR(9, 0) = "Desab" : VAR(9, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.Desab)
                VAR(10, 0) = "NEmit" : If _CX_CHEQUE.NEmit.Trim = "" = False Then VAR(10, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.NEmit.Trim, 60)) Else VAR(10, 1) = ""
                VAR(11, 0) = "CPort" : If _CX_CHEQUE.CPort > 0 Then VAR(11, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.CPort) Else VAR(11, 1) = ""
                VAR(12, 0) = "NPort" : If _CX_CHEQUE.NPort.Trim = "" = False Then VAR(12, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.NPort.Trim, 40)) Else VAR(12, 1) = ""
                VAR(13, 0) = "CDest" : If _CX_CHEQUE.CDest > 0 Then VAR(13, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.CDest) Else VAR(13, 1) = ""
                VAR(14, 0) = "NDest" : If _CX_CHEQUE.NDest.Trim = "" = False Then VAR(14, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.NDest.Trim, 40)) Else VAR(14, 1) = ""
                VAR(15, 0) = "DEnv" : If _CX_CHEQUE.DEnv.HasValue Then VAR(15, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.DEnv) Else VAR(15, 1) = ""
                VAR(16, 0) = "DVenc" : If _CX_CHEQUE.DVenc.HasValue Then VAR(16, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.DVenc) Else VAR(16, 1) = ""
                VAR(17, 0) = "CVend" : If _CX_CHEQUE.CVend > 0 Then VAR(17, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.CVend) Else VAR(17, 1) = ""
                VAR(18, 0) = "DMov" : If _CX_CHEQUE.DMov.HasValue Then VAR(18, 1) = "?" : .Parameters.AddWithValue("?", _CX_CHEQUE.DMov) Else VAR(18, 1) = ""
                VAR(19, 0) = "Foto" : If _CX_CHEQUE.FOTO.Trim = "" = False Then VAR(19, 1) = "?" : .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_CX_CHEQUE.FOTO.Trim, 255)) Else VAR(19, 1) = ""
                ' Collects the kept column names with a trailing comma, for example
                ' "Venda,Valor,".
                While conta <= 20
                    If VAR(conta, 1) <> "" Then
                        v1 = v1 & VAR(conta, 0) & ","
                    End If
                    conta = conta + 1
                End While
                Dim cont As Integer = v1.ToString.Length - 1
                ' Drops the trailing comma: "Venda,Valor," has length 12, so Left(v1, 11) gives
                ' "Venda,Valor".
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(v1, 1) = "," Then
                    v1 = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(v1, cont)
                End If
                conta = 0
                ' Uses the same test on slot 1 as the name loop, so the number of "?" marks equals
                ' both the column count and the parameter count.
                While conta <= 20
                    If VAR(conta, 1) <> "" Then
                        v2 = v2 & VAR(conta, 1) & ","
                    End If
                    conta = conta + 1
                End While
                cont = v2.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(v2, 1) = "," Then
                    v2 = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(v2, cont)
                End If
                ' With only Venda and Desab kept this reads INSERT INTO CX_CHEQUE (Venda,Desab)
                ' VALUES (?,?).
                SQL = "INSERT  INTO  CX_CHEQUE  (" & v1 & ")" & " VALUES (" & v2 & ")"
                .CommandText = SQL
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With

            ' Commit runs only after ExecuteNonQuery succeeds; any exception before it leads to
            ' the rollback below.
            _transacao.Commit()
            _retvalor = True
            Return True

        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            ' Only the message is carried over, so the caller loses the original exception type
            ' and stack trace.
            Throw New System.Exception(ex.Message)
        Finally
            ' Runs on success and failure alike, so the transaction field is Nothing after every
            ' call.
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            ' Closes the shared connection after each insert; the next call reconnects through
            ' Conexao.Conectar.
            Conexao.Desconectar()

        End Try
    End Function
End Class
