' Writes the fields of the _Areceber entity back to the ARECEBER table as one parameterized
' UPDATE, run inside a ReadCommitted transaction on the shared Conexao connection. A column enters
' the SET list only when its value counts as filled: non-blank text, a positive number, a date, or
' not Nothing. Columns that are not filled keep their stored values. Placeholders are positional
' "?", so parameters are added in the same order their fragments are later joined, followed by the
' WHERE values. The row is chosen by ID, else by Doc plus CCliFor, else by Doc alone, and any
' failure rolls back and is rethrown.
Imports Extencoes_Solar.Solar.Extencao

Imports System.Data.OleDb
Imports Key.Entidades
Imports loguin.DAL


Public Class AlterarAReceberDao

	''' <summary>
	''' Holds the transaction from BeginTransaction until the Finally block disposes it and resets
	''' it to Nothing.
	''' </summary>
	Private _transacao As OleDbTransaction = Nothing 'transação do banco de dados
	''' <summary>
	''' Must be assigned before AlterarAReceber is called; a Nothing entity makes the first Trim
	''' throw inside the Try, so it surfaces as the rethrown exception.
	''' </summary>
	Public _Areceber As AReceber
	Private Command As New OleDbCommand

	''' <summary>
	''' Returns True only after the commit succeeds; every failure path throws instead of returning
	''' False.
	''' </summary>
	Public Function AlterarAReceber() As Boolean
		Dim registrar As Boolean = False
		Try
			'CONECTA COM O BANCO DE DADOS 
			Conexao.Conectar()
			'INICIADO UMA TRANSACAO COM O BANCO DE DADOS
			_transacao = Conexao.connection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
			Command.Connection = Conexao.connection
			With Command
				.Connection = Conexao.connection
				.CommandType = CommandType.Text
				Dim Php As String = ""
				' Each row pairs a "Column=" fragment (index 0) with "?" or "" (index 1); the
				' bounds give 33 rows, of which rows 0 to 31 are filled and row 32 stays Nothing.
				Dim vData(,) = New Object(32, 1) {}
				Dim vdLin = 0
				Dim oSql As Object = ""
				Dim nLin As Object = ""

				' This pattern repeats for each column: a blank or non-positive value adds neither
				' a fragment nor a parameter, so this method cannot clear a column to empty or
				' zero.
				vData(0, 0) = "Origem1="
				If _Areceber.Origem1.Trim <> "" Then
					vData(0, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Origem1.Trim, 100))
				Else
					vData(0, 1) = ""
				End If

				vData(1, 0) = "Origem2="
				If _Areceber.Origem2.Trim <> "" Then
					vData(1, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Origem2.Trim, 100))
				Else
					vData(1, 1) = ""
				End If

				vData(2, 0) = "NNumero="
				If _Areceber.NNumero.Trim <> "" Then
					vData(2, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.NNumero.Trim, 50))
				Else
					vData(2, 1) = ""
				End If

				vData(3, 0) = "CCliFor="
				If _Areceber.CCliFor > 0 Then
					vData(3, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.CCliFor)
				Else
					vData(3, 1) = ""
				End If

				vData(4, 0) = "NCliFor="
				If _Areceber.NCliFor.Trim <> "" Then
					vData(4, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.NCliFor.Trim, 100))
				Else
					vData(4, 1) = ""
				End If

				vData(5, 0) = "Forma="
				If _Areceber.Forma > 0 Then
					vData(5, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.Forma)
				Else
					vData(5, 1) = ""
				End If

				vData(6, 0) = "CLocal="
				If _Areceber.CLocal > 0 Then
					vData(6, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.CLocal)
				Else
					vData(6, 1) = ""
				End If

				vData(7, 0) = "CConta="
				If _Areceber.CConta > 0 Then
					vData(7, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.CConta)
				Else
					vData(7, 1) = ""
				End If

				vData(8, 0) = "CMoeda="
				If _Areceber.CMoeda > 0 Then
					vData(8, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.CMoeda)
				Else
					vData(8, 1) = ""
				End If

				vData(9, 0) = "Bco="
				If _Areceber.Bco.Trim <> "" Then
					vData(9, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Bco.Trim, 10))
				Else
					vData(9, 1) = ""
				End If

				vData(10, 0) = "TDoc="
				If _Areceber.TDoc.Trim <> "" Then
					vData(10, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.TDoc.Trim, 10))
				Else
					vData(10, 1) = ""
				End If

				vData(11, 0) = "Doc="
				If _Areceber.Doc.Trim <> "" Then
					vData(11, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Doc.Trim, 100))
				Else
					vData(11, 1) = ""
				End If

				vData(12, 0) = "DMov="
				' IsDate decides inclusion, so a value not recognized as a date leaves DMov
				' unchanged.
				If IsDate(_Areceber.DMov) Then
					vData(12, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.DMov)
				Else
					vData(12, 1) = ""
				End If

				vData(13, 0) = "DEmis="
				If IsDate(_Areceber.DEmis) Then
					vData(13, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.DEmis)
				Else
					vData(13, 1) = ""
				End If

				vData(14, 0) = "DVenc="
				If IsDate(_Areceber.DVenc) Then
					vData(14, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.DVenc)
				Else
					vData(14, 1) = ""
				End If

				vData(15, 0) = "DDesc="
				If IsDate(_Areceber.DDesc) Then
					vData(15, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.DDesc)
				Else
					vData(15, 1) = ""
				End If

				vData(16, 0) = "Valor="
				If _Areceber.Valor > 0 Then
					vData(16, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.Valor)
				Else
					vData(16, 1) = ""
				End If

				vData(17, 0) = "Saldo="
				' Only positive amounts are written, so a Saldo of 0 leaves the stored balance as
				' it was.
				If _Areceber.Saldo > 0 Then
					vData(17, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.Saldo)
				Else
					vData(17, 1) = ""
				End If

				vData(18, 0) = "Obs1="
				If _Areceber.Obs1.Trim <> "" Then
					vData(18, 1) = "?"
					' Unlike the other text columns, Obs1 is sent without a length limit.
					.Parameters.AddWithValue("?", _Areceber.Obs1.Trim)
				Else
					vData(18, 1) = ""
				End If

				vData(19, 0) = "CVend="
				If _Areceber.CVend > 0 Then
					vData(19, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.CVend)
				Else
					vData(19, 1) = ""
				End If

				vData(20, 0) = "CCusto="
				If _Areceber.CCusto > 0 Then
					vData(20, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.CCusto)
				Else
					vData(20, 1) = ""
				End If

				vData(21, 0) = "COutro="
				If _Areceber.COutro > 0 Then
					vData(21, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.COutro)
				Else
					vData(21, 1) = ""
				End If

				vData(22, 0) = "CF="
				If _Areceber.CF.Trim <> "" Then
					vData(22, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.CF.Trim, 50))
				Else
					vData(22, 1) = ""
				End If

				vData(23, 0) = "NF="
				If _Areceber.NF.Trim <> "" Then
					vData(23, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.NF.Trim, 50))
				Else
					vData(23, 1) = ""
				End If

				vData(24, 0) = "CPR="
				If _Areceber.CPR.Trim <> "" Then
					vData(24, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.CPR.Trim, 10))
				Else
					vData(24, 1) = ""
				End If

				vData(25, 0) = "CCob="
				If _Areceber.CCob.Trim <> "" Then
					vData(25, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.CCob.Trim, 50))
				Else
					vData(25, 1) = ""
				End If

				vData(26, 0) = "Desab="
				' Desab is written unconditionally, which guarantees the SET list is never empty.
				vData(26, 1) = "?"
				.Parameters.AddWithValue("?", _Areceber.Desab)

				vData(27, 0) = "Juro="
				If _Areceber.Juro > 0 Then
					vData(27, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.Juro)
				Else
					vData(27, 1) = ""
				End If

				vData(28, 0) = "multa="
				If _Areceber.multa > 0 Then
					vData(28, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.multa)
				Else
					vData(28, 1) = ""
				End If

				vData(29, 0) = "iDesc="
				If _Areceber.iDesc > 0 Then
					vData(29, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.iDesc)
				Else
					vData(29, 1) = ""
				End If

				vData(30, 0) = "AIGPM="
				' Only Nothing excludes AIGPM and IGPM, so a zero value is still written.
				If _Areceber.AIGPM IsNot Nothing Then
					vData(30, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.AIGPM)
				Else
					vData(30, 1) = ""
				End If

				vData(31, 0) = "IGPM="
				If _Areceber.IGPM IsNot Nothing Then
					vData(31, 1) = "?"
					.Parameters.AddWithValue("?", _Areceber.IGPM)
				Else
					vData(31, 1) = ""
				End If


				' Joining in row order keeps each fragment aligned with its parameter. Example:
				' with only Origem1 and Desab filled and ID 7, this gives "Origem1=?,Desab=?,"
				' with parameters Origem1, Desab and then 7.
				For y As Integer = 0 To 32
					If vData(y, 1) <> "" Then
						oSql = oSql & vData(y, 0) & vData(y, 1) & ","
					End If
				Next
				Dim pos As Integer = oSql.ToString.Length - 1
				' Drops the trailing comma, so the example becomes "Origem1=?,Desab=?".
				If ExtencaoSolar.Right(oSql, 1) = "," Then
					oSql = ExtencaoSolar.Left(oSql, pos)
				End If

				' The key value is added after all SET parameters because its "?" is the last one
				' in the statement.
				If Val(_Areceber.ID) > 0 Then
					Php = "UPDATE ARECEBER SET " & oSql & " Where ID=?"
					.Parameters.AddWithValue("?", _Areceber.ID)
				ElseIf Val(_Areceber.CCliFor) > 0 Then
					' The WHERE compares against Doc as held in the entity, untrimmed, while the
					' SET clause sends the trimmed Doc.
					Php = "UPDATE ARECEBER SET " & oSql & " Where DOC=? and ARECEBER.CCLifor = ?"
					.Parameters.AddWithValue("?", _Areceber.Doc)
					.Parameters.AddWithValue("?", _Areceber.CCliFor)
				Else
					' With neither ID nor CCliFor, every row with that DOC is updated.
					Php = "UPDATE ARECEBER SET " & oSql & " Where DOC=?"
					.Parameters.AddWithValue("?", _Areceber.Doc)
				End If


				.CommandText = Php
				' OleDb refuses to run a command on a connection with a pending transaction unless
				' the command is enlisted in that transaction.
				.Transaction = _transacao
				.ExecuteNonQuery()
				.Parameters.Clear()
			End With
			_transacao.Commit() 'comita 
			registrar = True  'tudo obteve sucesso
			Return registrar
		Catch ex As Exception 'excecao
			' Rolls back only if BeginTransaction succeeded; the new exception keeps the message
			' but not the original type or stack trace.
			If _transacao IsNot Nothing Then
				_transacao.Rollback()
			End If
			Throw New Exception(ex.Message)
		Finally
			' Runs after the Return and after the rethrow alike, so the transaction, command and
			' connection are released on both paths.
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
