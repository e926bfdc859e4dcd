' Writes the fields of the _Bco entity to the BCO table as one parameterized UPDATE keyed by CBco,
' inside a ReadCommitted transaction on the shared Conexao connection. A column enters the SET
' list only when its value is non-blank text, a positive number, or not Nothing. Each "?"
' parameter is added in the same order the fragments are later joined, with the key value last.
' Failures roll back and are rethrown, and the Finally block releases the transaction and command
' and disconnects.
Imports Extencoes_Solar.Solar.Extencao

Imports System.Data.OleDb
Imports Key.Entidades
Imports loguin.DAL
Public Class AlterarBcoDao

	Private _transacao As OleDbTransaction = Nothing 'transação do banco de dados
	''' <summary>
	''' Must be set before AlterarBco runs; its CBco selects the row, and a Nothing entity makes the
	''' first property access throw inside the Try.
	''' </summary>
	Public _Bco As Bco
	Private Command As New OleDbCommand

	''' <summary>
	''' Returns True only after the commit; errors are thrown and never reported as False.
	''' </summary>
	Public Function AlterarBco() As Boolean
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
				' The bounds give 25 rows, 0 to 24; rows 0 to 23 are filled and row 24 stays
				' Nothing.
				Dim vData(,) = New Object(24, 1) {}
				Dim vdLin = 0
				Dim oSql As Object = ""
				Dim nLin As Object = ""

				vData(0, 0) = "CBco="
				' CBco is also the WHERE key, so when it is positive it is written back with its
				' own value and keeps the SET list non-empty.
				If Val(_Bco.CBco) > 0 Then
					vData(0, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.CBco)
				Else
					vData(0, 1) = ""
				End If

				vData(1, 0) = "NBco="
				If _Bco.NBco.Trim <> "" Then
					vData(1, 1) = "?"
					' Text columns are trimmed and, unlike in the receivables update, sent without
					' a length limit.
					.Parameters.AddWithValue("?", _Bco.NBco.ToString.Trim)
				Else
					vData(1, 1) = ""
				End If

				vData(2, 0) = "Agencia="
				If _Bco.Agencia.Trim <> "" Then
					vData(2, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Agencia.ToString.Trim)
				Else
					vData(2, 1) = ""
				End If

				vData(3, 0) = "UF="
				If _Bco.UF.Trim <> "" Then
					vData(3, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.UF.ToString.Trim)
				Else
					vData(3, 1) = ""
				End If

				vData(4, 0) = "Cid="
				If _Bco.Cid.Trim <> "" Then
					vData(4, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Cid.ToString.Trim)
				Else
					vData(4, 1) = ""
				End If

				vData(5, 0) = "Fone="
				If _Bco.Fone.Trim <> "" Then
					vData(5, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Fone.ToString.Trim)
				Else
					vData(5, 1) = ""
				End If

				vData(6, 0) = "CCor="
				If _Bco.CCor.Trim <> "" Then
					vData(6, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.CCor.ToString.Trim)
				Else
					vData(6, 1) = ""
				End If

				vData(7, 0) = "Correntista="
				If _Bco.Correntista.Trim <> "" Then
					vData(7, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Correntista.ToString.Trim)
				Else
					vData(7, 1) = ""
				End If

				vData(8, 0) = "Normal="
				' Normal, Desab and Homol are excluded only when Nothing, so any other value,
				' false or zero included, is written.
				If _Bco.Normal IsNot Nothing Then
					vData(8, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Normal)
				Else
					vData(8, 1) = ""
				End If

				vData(9, 0) = "Printer="
				If _Bco.Printer.Trim <> "" Then
					vData(9, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Printer.ToString.Trim)
				Else
					vData(9, 1) = ""
				End If

				vData(10, 0) = "Desab="
				If _Bco.Desab IsNot Nothing Then
					vData(10, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Desab)
				Else
					vData(10, 1) = ""
				End If

				vData(11, 0) = "CCorrentista="
				If Val(_Bco.CCorrentista) > 0 Then
					vData(11, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.CCorrentista)
				Else
					vData(11, 1) = ""
				End If

				vData(12, 0) = "Carteira="
				If _Bco.Carteira.Trim <> "" Then
					vData(12, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Carteira.ToString.Trim)
				Else
					vData(12, 1) = ""
				End If

				vData(13, 0) = "seqBanco="
				If _Bco.seqBanco.Trim <> "" Then
					vData(13, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.seqBanco.ToString.Trim)
				Else
					vData(13, 1) = ""
				End If

				vData(14, 0) = "PostoCop="
				If _Bco.PostoCop.Trim <> "" Then
					vData(14, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.PostoCop.ToString.Trim)
				Else
					vData(14, 1) = ""
				End If

				vData(15, 0) = "TipoCobranca="
				If _Bco.TipoCobranca.Trim <> "" Then
					vData(15, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.TipoCobranca.ToString.Trim)
				Else
					vData(15, 1) = ""
				End If

				vData(16, 0) = "TipoCarteira="
				If _Bco.TipoCarteira.Trim <> "" Then
					vData(16, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.TipoCarteira.ToString.Trim)
				Else
					vData(16, 1) = ""
				End If

				vData(17, 0) = "Filler1="
				If _Bco.Filler1.Trim <> "" Then
					vData(17, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Filler1.ToString.Trim)
				Else
					vData(17, 1) = ""
				End If

				vData(18, 0) = "Filler2="
				If _Bco.Filler2.Trim <> "" Then
					vData(18, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Filler2.ToString.Trim)
				Else
					vData(18, 1) = ""
				End If

				vData(19, 0) = "Homol="
				If _Bco.Homol IsNot Nothing Then
					vData(19, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Homol)
				Else
					vData(19, 1) = ""
				End If

				vData(20, 0) = "digAg="
				If _Bco.digAg.Trim <> "" Then
					vData(20, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.digAg.ToString.Trim)
				Else
					vData(20, 1) = ""
				End If

				vData(21, 0) = "digCC="
				If _Bco.digCC.Trim <> "" Then
					vData(21, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.digCC.ToString.Trim)
				Else
					vData(21, 1) = ""
				End If

				vData(22, 0) = "Id="
				' Id is an ordinary updated column here; the row is matched by CBco, not by Id.
				If _Bco.Id.Trim <> "" Then
					vData(22, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.Id.ToString.Trim)
				Else
					vData(22, 1) = ""
				End If

				vData(23, 0) = "seqLocal="
				If _Bco.seqLocal.Trim <> "" Then
					vData(23, 1) = "?"
					.Parameters.AddWithValue("?", _Bco.seqLocal.ToString.Trim)
				Else
					vData(23, 1) = ""
				End If

				' Joins filled rows in index order to match the parameter order. Example: with
				' only CBco 3 and NBco filled, this gives "CBco=?,NBco=?," and then
				' "CBco=?,NBco=?" once the comma is dropped, with parameters 3, NBco and 3.
				For y As Integer = 0 To 25 - 1
					If vData(y, 1) <> "" Then
						oSql = oSql & vData(y, 0) & vData(y, 1) & ","
					End If
				Next
				Dim pos As Integer = oSql.ToString.Length - 1
				If ExtencaoSolar.Right(oSql, 1) = "," Then
					oSql = ExtencaoSolar.Left(oSql, pos)
				End If

				' When CBco is not positive and no other column qualifies, the SET list is empty.
				Php = "UPDATE BCO SET " & oSql & " Where CBCo=?"
				.Parameters.AddWithValue("?", _Bco.CBco)

				.CommandText = Php
				' Enlisting in the transaction is required because the connection has one pending.
				.Transaction = _transacao
				.ExecuteNonQuery()
				.Parameters.Clear()
			End With
			_transacao.Commit() 'comita 
			registrar = True  'tudo obteve sucesso
			Return registrar
		Catch ex As Exception 'excecao
			' Rolls back only if the transaction was started; the rethrown exception carries only
			' the message.
			If _transacao IsNot Nothing Then
				_transacao.Rollback()
			End If
			Throw New Exception(ex.Message)
		Finally
			' Runs on both the success and the failure path.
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
