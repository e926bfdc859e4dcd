' Inserts one production-cost row into CUSTOS_DE_PRODUCAO, sending only the columns whose optional
' arguments carry a value. Adicionar_Custos_de_Producao fills a name and marker table while adding
' positional OleDb parameters in the same order. It then joins the chosen names and "?" markers
' into an INSERT run inside a ReadCommitted transaction. Any error rolls the transaction back and
' is rethrown as a new Exception carrying only the message, and the connection is closed in all
' cases.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL

Public Class Adicionar_Custos_de_ProducaoDao
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' Disposed and cleared in Finally, so a new instance is needed for each insert.
    ''' </summary>
    Private Command As New OleDbCommand
    ''' <summary>
    ''' Every argument is optional: blank strings, a missing date and numbers of zero or below are
    ''' left out of the statement rather than sent as empty values.
    ''' </summary>
    Public Function Adicionar_Custos_de_Producao(Optional ByVal CContaBase As String = "", Optional ByVal NCOntaBase As String = "", Optional ByVal CConta As String = "", Optional ByVal NCOnta As String = "", Optional ByVal Data As Nullable(Of Date) = Nothing, Optional ByVal DESCRICAO As String = "", Optional ByVal Preco As Double = 0, Optional ByVal Total As Double = 0, Optional ByVal UNID_SC As Double = 0, Optional ByVal HA As Double = 0, Optional ByVal LITROS As Double = 0, Optional ByVal QTD_HA As Double = 0, Optional ByVal AREA_TOTAL As Double = 0, Optional ByVal VALOR_HA As Double = 0, Optional ByVal VALOR_SACA As Double = 0, Optional ByVal VALOR_CONTRATADO As Double = 0) As Boolean
        Try
            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim xComando = ""
                Dim xcampos = ""
                Dim xTamCampos As Integer
                Dim xInterroga = ""
                Dim xTamInter As Integer

                ' Rows 0 to 16 are filled; row 17 stays unset and, like an empty marker, is
                ' skipped by the joining loops.
                Dim v(17, 1) As Object
                Dim i As Integer


                ' Row 0 always has an empty marker, so ID is never part of the column list.
                v(0, 0) = "ID="
                v(0, 1) = ""
                v(1, 0) = "CContaBase"
                If CContaBase.Trim <> "" Then
                    v(1, 1) = "?"
                    ' Strings are trimmed before binding but not shortened.
                    .Parameters.AddWithValue("?", CContaBase.ToString.Trim())
                Else
                    v(1, 1) = ""
                End If
                v(2, 0) = "NCOntaBase"
                If NCOntaBase.Trim <> "" Then
                    v(2, 1) = "?"
                    .Parameters.AddWithValue("?", NCOntaBase.ToString.Trim())
                Else
                    v(2, 1) = ""
                End If
                v(3, 0) = "CConta"
                If CConta.Trim <> "" Then
                    v(3, 1) = "?"
                    .Parameters.AddWithValue("?", CConta.ToString.Trim())
                Else
                    v(3, 1) = ""
                End If
                v(4, 0) = "NCOnta"
                If NCOnta.Trim <> "" Then
                    v(4, 1) = "?"
                    .Parameters.AddWithValue("?", NCOnta.ToString.Trim())
                Else
                    v(4, 1) = ""
                End If
                v(5, 0) = "Data"
                ' IsDate is False for a Nullable(Of Date) with no value, so Data is sent only when
                ' the caller supplies a date.
                If IsDate(Data) Then
                    v(5, 1) = "?"
                    ' A Nullable that holds a value boxes to the date itself, so the parameter
                    ' carries a plain Date.
                    .Parameters.AddWithValue("?", Data)
                Else
                    v(5, 1) = ""
                End If
                v(6, 0) = "DESCRICAO"
                If DESCRICAO.Trim <> "" Then
                    v(6, 1) = "?"
                    .Parameters.AddWithValue("?", DESCRICAO.ToString.Trim())
                Else
                    v(6, 1) = ""
                End If
                v(7, 0) = "Preco"
                ' Negative amounts are dropped as well as zero; for example, Preco = -3 omits the
                ' column entirely.
                If Val(Preco) > 0 Then
                    v(7, 1) = "?"
                    .Parameters.AddWithValue("?", Preco)
                Else
                    v(7, 1) = ""
                End If
                v(8, 0) = "Total"
                If Val(Total) > 0 Then
                    v(8, 1) = "?"
                    .Parameters.AddWithValue("?", Total)
                Else
                    v(8, 1) = ""
                End If
                v(9, 0) = "UNID_SC"
                If Val(UNID_SC) > 0 Then
                    v(9, 1) = "?"
                    .Parameters.AddWithValue("?", UNID_SC)
                Else
                    v(9, 1) = ""
                End If
                v(10, 0) = "HA"
                If Val(HA) > 0 Then
                    v(10, 1) = "?"
                    .Parameters.AddWithValue("?", HA)
                Else
                    v(10, 1) = ""
                End If
                v(11, 0) = "LITROS"
                If Val(LITROS) > 0 Then
                    v(11, 1) = "?"
                    .Parameters.AddWithValue("?", LITROS)
                Else
                    v(11, 1) = ""
                End If
                v(12, 0) = "QTD_HA"
                If Val(QTD_HA) > 0 Then
                    v(12, 1) = "?"
                    .Parameters.AddWithValue("?", QTD_HA)
                Else
                    v(12, 1) = ""
                End If
                v(13, 0) = "AREA_TOTAL"
                If Val(AREA_TOTAL) > 0 Then
                    v(13, 1) = "?"
                    .Parameters.AddWithValue("?", AREA_TOTAL)
                Else
                    v(13, 1) = ""
                End If
                v(14, 0) = "VALOR_HA"
                If Val(VALOR_HA) > 0 Then
                    v(14, 1) = "?"
                    .Parameters.AddWithValue("?", VALOR_HA)
                Else
                    v(14, 1) = ""
                End If
                v(15, 0) = "VALOR_SACA"
                If Val(VALOR_SACA) > 0 Then
                    v(15, 1) = "?"
                    .Parameters.AddWithValue("?", VALOR_SACA)
                Else
                    v(15, 1) = ""
                End If
                v(16, 0) = "VALOR_CONTRATADO"
                If Val(VALOR_CONTRATADO) > 0 Then
                    v(16, 1) = "?"
                    .Parameters.AddWithValue("?", VALOR_CONTRATADO)
                Else
                    v(16, 1) = ""
                End If
                ' Example: CConta "101 " and Preco 12.5 give xcampos "CConta,Preco," and the
                ' parameters "101" and 12.5; the trailing comma is removed next.
                For i = 0 To 17
                    If v(i, 1) <> "" Then xcampos = xcampos & v(i, 0) & ","
                Next
                ' Length minus one keeps everything but the final comma; for an empty list the
                ' Right test fails, so nothing is cut.
                xTamCampos = xcampos.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(xcampos, 1) = "," Then xcampos = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(xcampos, xTamCampos)

                For i = 0 To 17
                    If v(i, 1) <> "" Then xInterroga = xInterroga & v(i, 1) & ","
                Next
                ' Mirrors the column list with one "?" for each sent column, for example "?,?".
                xTamInter = xInterroga.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(xInterroga, 1) = "," Then xInterroga = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(xInterroga, xTamInter)
                xComando = "INSERT  INTO  CUSTOS_DE_PRODUCAO  (" & xcampos & ")" & " VALUES (" & xInterroga & ")"

                .CommandText = xComando
                ' An OleDb command on a connection with an open transaction must be enlisted in
                ' it, or ExecuteNonQuery throws.
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            _transacao.Commit()

            _retvalor = True
            Adicionar_Custos_de_Producao = True
        Catch ex As Exception
            ' Checked because Conectar or BeginTransaction may fail before a transaction exists.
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
            ' Runs on success and failure alike, closing the shared connection opened at the
            ' start.
            Conexao.Desconectar()
        End Try

    End Function

End Class
