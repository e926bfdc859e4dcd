' Records a forecast row in PREVISAO_PR and then moves the date of the matching account entry.
' AdicionarPrevisaoPR builds a sparse INSERT: each argument with a usable value contributes its
' column name, a "?" marker and a positional parameter, all in matching order. After the commit,
' Tipo chooses whether an AlterarAReceberDao or an AlterarAPagarDao receives doc, CClifor and the
' forecast date as the new DDesc. Errors roll back and are rethrown as a plain Exception with the
' original message, and the connection is closed in all cases.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL

Public Class AdicionarPrevisaoPRDao
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    Private Command As New OleDbCommand
    Public Function AdicionarPrevisaoPR(Usuaio As String, Tipo As String, DataHora As String, Previsao As String, CClifor As Integer, NClifor As String, Informacoes As String, doc As String) As Boolean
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

                ' Rows 0 to 7 are used; row 8 stays unset and compares equal to "", so both
                ' joining loops skip it.
                Dim v(8, 1) As Object
                Dim i As Integer


                v(0, 0) = "Usuaio"
                If Usuaio.Trim <> "" Then
                    v(0, 1) = "?"
                    ' Trimmed, then cut to 15 characters; Tipo below is cut to 2 and NClifor to
                    ' 100.
                    .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(Usuaio.Trim(), 15))
                Else
                    v(0, 1) = ""
                End If
                v(1, 0) = "Tipo"
                If Tipo.Trim <> "" Then
                    v(1, 1) = "?"
                    .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(Tipo.Trim(), 2))
                Else
                    v(1, 1) = ""
                End If
                v(2, 0) = "DataHora"
                ' DataHora is tested as a date but bound as the original string, leaving the
                ' provider to convert it; Previsao is handled the same way.
                If IsDate(DataHora) Then
                    v(2, 1) = "?"
                    .Parameters.AddWithValue("?", DataHora)
                Else
                    v(2, 1) = ""
                End If
                v(3, 0) = "Previsao"
                If IsDate(Previsao) Then
                    v(3, 1) = "?"
                    .Parameters.AddWithValue("?", Previsao)
                Else
                    v(3, 1) = ""
                End If
                v(4, 0) = "CClifor"
                ' Zero or negative codes leave CClifor out of the insert.
                If Val(CClifor) > 0 Then
                    v(4, 1) = "?"
                    .Parameters.AddWithValue("?", CClifor)
                Else
                    v(4, 1) = ""
                End If
                v(5, 0) = "NClifor"
                If NClifor.Trim <> "" Then
                    v(5, 1) = "?"
                    .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(NClifor.Trim(), 100))
                Else
                    v(5, 1) = ""
                End If
                v(6, 0) = "Informacoes"
                If Informacoes.Trim <> "" Then
                    v(6, 1) = "?"
                    .Parameters.AddWithValue("?", Informacoes.Trim())
                Else
                    v(6, 1) = ""
                End If
                v(7, 0) = "Doc"
                If Tipo.Trim <> "" Then
                    v(7, 1) = "?"
                    ' doc is trimmed and cut to 15 characters before binding.
                    .Parameters.AddWithValue("?", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(doc.Trim(), 15))
                Else
                    v(7, 1) = ""
                End If
                For i = 0 To 8
                    If v(i, 1) <> "" Then xcampos = xcampos & v(i, 0) & ","
                Next
                xTamCampos = xcampos.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(xcampos, 1) = "," Then xcampos = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(xcampos, xTamCampos)

                For i = 0 To 8
                    If v(i, 1) <> "" Then xInterroga = xInterroga & v(i, 1) & ","
                Next
                xTamInter = xInterroga.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(xInterroga, 1) = "," Then xInterroga = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(xInterroga, xTamInter)
                ' Example: with Usuaio, Tipo, Previsao and CClifor set, this gives INSERT INTO
                ' PREVISAO_PR (Usuaio,Tipo,Previsao,CClifor) VALUES (?,?,?,?).
                xComando = "INSERT  INTO  PREVISAO_PR  (" & xcampos & ")" & " VALUES (" & xInterroga & ")"

                .CommandText = xComando
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            _transacao.Commit()
            _retvalor = True
            ' Runs after the commit, so this update is not part of the insert's transaction. Only
            ' a trimmed Tipo of exactly "AR" updates a receivable; any other value, including an
            ' empty one, updates a payable.
            If Tipo.Trim = "AR" Then
                Dim ae As New AlterarAReceberDao
                Dim au As New AReceber
                au.Doc = doc
                au.CCliFor = CClifor
                ' CDate raises an error for a Previsao that is not a date, whereas the insert
                ' above simply skips such a value.
                au.DDesc = CDate(Previsao)
                ae._Areceber = au
                ae.AlterarAReceber()
            Else
                Dim ba As New AlterarAPagarDao
                Dim pe As New Apagar
                pe.Doc = doc
                pe.CCliFor = CClifor
                pe.DDesc = CDate(Previsao)
                ba._Apagar = pe
                ba.AlterarAPagar()
            End If

            AdicionarPrevisaoPR = True
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' Command is disposed and cleared here, so a fresh instance is needed for each
            ' forecast.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try

    End Function
End Class
