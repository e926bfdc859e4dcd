' Inserts one payment-order row inside a transaction on the shared Conexao connection.
' AdicionarOrdemDePagamento sends a column only when its argument holds a usable value. For each
' such column it records the name with a "?" marker and binds the value as a positional parameter
' at the same step, then joins the chosen names and markers into the INSERT text. Failures roll
' back and are rethrown as a new Exception carrying the original message, and the connection is
' closed either way.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL

Public Class AdicionarOrdemDePagamentoDao
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' Disposed and set to Nothing in the Finally block, so each instance can run the insert only
    ''' once.
    ''' </summary>
    Private Command As New OleDbCommand
    Public Function AdicionarOrdemDePagamento(DEmis As Date, clientebancoID As Integer, Descricao As String, Valor As Double, AutorizadoPor As String) As Boolean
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

                ' Column 0 holds the column name and column 1 holds "?" or "" to mark whether it
                ' is sent; OleDb binds "?" by position, so rows must be filled in the same order
                ' the parameters are added.
                Dim v(5, 1) As Object
                Dim i As Integer


                v(0, 0) = "clientebancoID"
                ' Zero or negative IDs leave the column out of the INSERT.
                If Val(clientebancoID) > 0 Then
                    v(0, 1) = "?"
                    .Parameters.AddWithValue("?", clientebancoID)
                Else
                    v(0, 1) = ""
                End If
                v(1, 0) = "Descricao"
                If Descricao.Trim <> "" Then
                    v(1, 1) = "?"
                    ' Cut to its first 255 characters before binding.
                    .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(Descricao, 255))
                Else
                    v(1, 1) = ""
                End If
                v(2, 0) = "AutorizadoPor"
                If AutorizadoPor.Trim <> "" Then
                    v(2, 1) = "?"
                    .Parameters.AddWithValue("?", AutorizadoPor)
                Else
                    v(2, 1) = ""
                End If
                v(3, 0) = "Valor"
                If Valor > 0 Then
                    v(3, 1) = "?"
                    .Parameters.AddWithValue("?", Valor)
                Else
                    v(3, 1) = ""
                End If
                v(4, 0) = "DEmis"
                ' A Date argument always passes IsDate, so the issue date is always sent.
                If IsDate(DEmis) Then
                    v(4, 1) = "?"
                    .Parameters.AddWithValue("?", DEmis)
                Else
                    v(4, 1) = ""
                End If


                ' Row 5 is never filled; an unset Object compares equal to "" here, so it adds
                ' nothing. Example: with only Descricao and Valor set, xcampos becomes
                ' "Descricao,Valor," and the next lines drop the trailing comma.
                For i = 0 To 5
                    If v(i, 1) <> "" Then xcampos = xcampos & v(i, 0) & ","
                Next
                xTamCampos = xcampos.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(xcampos, 1) = "," Then xcampos = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(xcampos, xTamCampos)

                For i = 0 To 4
                    If v(i, 1) <> "" Then xInterroga = xInterroga & v(i, 1) & ","
                Next
                xTamInter = xInterroga.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(xInterroga, 1) = "," Then xInterroga = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(xInterroga, xTamInter)
                ' For that example the text is INSERT INTO OrdemDePagamento (Descricao,Valor)
                ' VALUES (?,?).
                xComando = "INSERT  INTO  OrdemDePagamento  (" & xcampos & ")" & " VALUES (" & xInterroga & ")"

                .CommandText = xComando
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            _transacao.Commit()

            _retvalor = True
            AdicionarOrdemDePagamento = True
        Catch ex As Exception
            ' Guarded because Conectar or BeginTransaction may throw before a transaction exists.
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
            Conexao.Desconectar()
        End Try

    End Function

End Class
