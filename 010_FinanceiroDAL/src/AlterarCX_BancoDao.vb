' Updates one row of CX_BANCO, chosen by the ID of the entity the caller assigns to _CX_BANCO
' before calling AlterarCX_Banco. The method opens the shared connection in Loguin.DAL.Conexao and
' starts a read-committed transaction. It then builds a SET clause holding only the columns whose
' values count as supplied, adding one positional parameter per included column in the same order.
' It commits after a single ExecuteNonQuery, or rolls back and rethrows on error. The Finally
' block disposes the transaction and command and disconnects in both cases.
Option Explicit On

Imports System.Data.OleDb
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao

Public Class AlterarCX_BancoDao
    Private _transacao As OleDbTransaction = Nothing
    ''' <summary>
    ''' Holds the new values and the ID of the row to update; it must be set before AlterarCX_Banco
    ''' runs, since every step reads from it.
    ''' </summary>
    Public _CX_BANCO As CX_BANCO
    ''' <summary>
    ''' Created once per instance, then disposed and set to Nothing at the end of AlterarCX_Banco,
    ''' so each instance can perform only one update.
    ''' </summary>
    Private Command As OleDbCommand = New OleDbCommand()

    ''' <summary>
    ''' Returns True when the update commits; any failure is rethrown instead, so False never
    ''' reaches the caller.
    ''' </summary>
    Public Function AlterarCX_Banco() As Boolean
        Dim Retorno As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = CommandType.Text
                Dim strSql As String = ""
                ' Each row pairs a column assignment text with its placeholder: "?" when the
                ' column is written, "" when it keeps its stored value. Rows 0 to 18 are filled;
                ' rows 19 and 20 stay Nothing and are skipped by the join loop.
                Dim ListaSQL(20, 1)
                Dim i1 As Integer = 0
                Dim SqlTOT As Object = ""

                Dim Id As Object = ""

                ListaSQL(0, 0) = "CBco="
                ' Like the other number and text columns below, CBco is included only when
                ' supplied: numbers must be above zero and strings non-blank after trimming, so
                ' this method cannot set such a column to zero or to empty text.
                If Val(_CX_BANCO.CBco) > 0 Then
                    ListaSQL(0, 1) = "?"
                    ' OleDb binds "?" markers by position, not by name, so AddWithValue must run
                    ' in the same order as the ListaSQL rows; adding or moving a column means
                    ' keeping both in step.
                    .Parameters.AddWithValue("?", _CX_BANCO.CBco)
                Else
                    ListaSQL(0, 1) = ""
                End If


                ListaSQL(1, 0) = "Natu="
                If _CX_BANCO.Natu.Trim <> "" Then
                    ListaSQL(1, 1) = "?"
                    ' Trimmed text is cut to the column width before binding: 1 character here,
                    ' then 15, 15, 50, 100 and 100 for the later text columns; OBS is only
                    ' trimmed.
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_BANCO.Natu.ToString.Trim, 1))
                Else
                    ListaSQL(1, 1) = ""
                End If

                ListaSQL(2, 0) = "Venda="
                If _CX_BANCO.Venda.Trim <> "" Then
                    ListaSQL(2, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_BANCO.Venda.ToString.Trim, 15))
                Else
                    ListaSQL(2, 1) = ""
                End If

                ListaSQL(3, 0) = "Origem="
                If _CX_BANCO.Origem.Trim <> "" Then
                    ListaSQL(3, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_BANCO.Origem.ToString.Trim, 15))
                Else
                    ListaSQL(3, 1) = ""
                End If

                ListaSQL(4, 0) = "DOC="
                If _CX_BANCO.Doc.Trim <> "" Then
                    ListaSQL(4, 1) = "?"

                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_BANCO.Doc.ToString.Trim, 50))
                Else
                    ListaSQL(4, 1) = ""
                End If

                ListaSQL(5, 0) = "DMov="
                ' Dates are written only when IsDate accepts the value; otherwise the column keeps
                ' its stored value.
                If IsDate(_CX_BANCO.DMov) Then
                    ListaSQL(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DMov)

                Else
                    ListaSQL(5, 1) = ""

                End If

                ListaSQL(6, 0) = "DEmis="
                If IsDate(_CX_BANCO.DEmis) Then
                    ListaSQL(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DEmis)
                Else
                    ListaSQL(6, 1) = ""
                End If

                ListaSQL(7, 0) = "DVenc="
                If IsDate(_CX_BANCO.DVenc) Then
                    ListaSQL(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DVenc)
                Else
                    ListaSQL(7, 1) = ""
                End If
                ListaSQL(8, 0) = "DComp="
                If IsDate(_CX_BANCO.DComp) Then
                    ListaSQL(8, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.DComp)
                Else
                    ' Unlike the other dates, DComp is always assigned: a value that is not a date
                    ' sets the column to NULL, so any call without a DComp date clears the stored
                    ' one. This also means the SET clause is never empty.
                    ListaSQL(8, 1) = "?"
                    .Parameters.AddWithValue("?", DBNull.Value)
                End If
                ListaSQL(9, 0) = "Debito="
                If _CX_BANCO.Debito > 0 Then
                    ListaSQL(9, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Debito)
                Else
                    ListaSQL(9, 1) = ""
                End If

                ListaSQL(10, 0) = "Valor="
                If _CX_BANCO.Valor > 0 Then
                    ListaSQL(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Valor)

                Else
                    ListaSQL(10, 1) = ""

                End If
                ListaSQL(11, 0) = "Credito="
                If _CX_BANCO.Credito > 0 Then
                    ListaSQL(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Credito)

                Else
                    ListaSQL(11, 1) = ""

                End If
                ListaSQL(12, 0) = "COrigem="
                If _CX_BANCO.COrigem > 0 Then
                    ListaSQL(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.COrigem)

                Else
                    ListaSQL(12, 1) = ""

                End If
                ListaSQL(13, 0) = "NOrigem="
                If _CX_BANCO.NOrigem.Trim <> "" Then
                    ListaSQL(13, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_BANCO.NOrigem.ToString.Trim, 100))

                Else
                    ListaSQL(13, 1) = ""

                End If
                ListaSQL(14, 0) = "CDestino="
                If _CX_BANCO.CDestino > 0 Then
                    ListaSQL(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CDestino)

                Else
                    ListaSQL(14, 1) = ""

                End If
                ListaSQL(15, 0) = "NDestino="
                If _CX_BANCO.NDestino.Trim <> "" Then
                    ListaSQL(15, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_BANCO.NDestino.ToString.Trim, 100))

                Else
                    ListaSQL(15, 1) = ""

                End If
                ListaSQL(16, 0) = "OBS="
                If _CX_BANCO.OBS.Trim <> "" Then
                    ListaSQL(16, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.OBS.ToString.Trim)

                Else
                    ListaSQL(16, 1) = ""

                End If

                ListaSQL(17, 0) = "CConta="
                If _CX_BANCO.CConta > 0 Then
                    ListaSQL(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.CConta)

                Else
                    ListaSQL(17, 1) = ""

                End If
                ListaSQL(18, 0) = "Desab="
                ' Desab is written whenever it is not Nothing, whatever its value.
                If _CX_BANCO.Desab IsNot Nothing Then
                    ListaSQL(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_BANCO.Desab)

                Else
                    ListaSQL(18, 1) = ""

                End If

                ' Joins the included pairs in row order; for example, with only CBco and Valor
                ' supplied plus the always-present DComp, this gives "CBco=?,DComp=?,Valor=?,".
                For i1 = 0 To 20
                    If ListaSQL(i1, 1) <> "" Then
                        SqlTOT = SqlTOT & ListaSQL(i1, 0) & ListaSQL(i1, 1) & ","
                    End If

                Next
                Dim MaxGravado As Integer = SqlTOT.ToString.Length - 1
                ' Drops the trailing comma left by the loop, turning "CBco=?,DComp=?," into
                ' "CBco=?,DComp=?".
                If ExtencaoSolar.Right(SqlTOT, 1) = "," Then SqlTOT = ExtencaoSolar.Left(SqlTOT, MaxGravado)
                ' The row ID goes into the text directly, so the bound parameters cover only the
                ' SET values.
                strSql = "UPDATE CX_BANCO SET " & SqlTOT & " Where id=" & _CX_BANCO.ID
                .CommandText = strSql
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()

            End With
            _transacao.Commit()
            Retorno = True
        Catch ex As Exception
            ' Rolls back the whole update, then throws a new Exception that carries only the
            ' original message, so callers see neither the original exception type nor its stack
            ' trace.
            If _transacao IsNot Nothing Then _transacao.Rollback()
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

            ' Closes the shared connection opened at the start, on success and on failure alike.
            Loguin.DAL.Conexao.Desconectar()
        End Try
        Return Retorno
    End Function

End Class
