' Updates the remittance row in Bco_Rm identified by a bank code and a sequence number, setting
' its file path, inside a ReadCommitted transaction on the shared Conexao connection. The SET
' values go through positional parameters, while the WHERE values are concatenated into the SQL
' text as integers.
Imports Extencoes_Solar.Solar.Extencao

Imports System.Data.OleDb
Imports loguin.DAL
Public Class AlterarCaminhoRemessaDao

	Private _transacao As OleDbTransaction = Nothing 'transação do banco de dados
	Private Command As New OleDbCommand

	''' <summary>
	''' Returns True after the commit; errors roll back and are rethrown.
	''' </summary>
	Public Function AlterarCaminhoRemessa(SeqRemessa As Integer, LocalArquivo As String, CBco As Integer) As Boolean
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
				Dim vData(,) = New Object(3, 1) {}
				Dim vdLin = 0
				Dim oSql As Object = ""
				Dim nLin As Object = ""

				vData(0, 0) = "SeqRemessa="
				' SeqRemessa and CBco are written back with the same values that the WHERE uses to
				' find the row.
				If Val(SeqRemessa) > 0 Then
					vData(0, 1) = "?"
					.Parameters.AddWithValue("?", SeqRemessa)
				Else
					vData(0, 1) = ""
				End If

				vData(1, 0) = "LocalArquivo="
				' The path is tested trimmed but sent untrimmed, limited to 255; a Nothing path
				' throws at this Trim.
				If LocalArquivo.Trim <> "" Then
					vData(1, 1) = "?"
					.Parameters.AddWithValue("?", ExtencaoSolar.Left(LocalArquivo, 255))
				Else
					vData(1, 1) = ""
				End If

				vData(2, 0) = "CBco="
				If Val(CBco) > 0 Then
					vData(2, 1) = "?"
					.Parameters.AddWithValue("?", CBco)
				Else
					vData(2, 1) = ""
				End If

				For y As Integer = 0 To 4 - 1
					If vData(y, 1) <> "" Then
						oSql = oSql & vData(y, 0) & vData(y, 1) & ","
					End If
				Next
				Dim pos As Integer = oSql.ToString.Length - 1
				If ExtencaoSolar.Right(oSql, 1) = "," Then
					oSql = ExtencaoSolar.Left(oSql, pos)
				End If

				' Example: SeqRemessa 5, CBco 2 and a path give "UPDATE Bco_Rm SET
				' SeqRemessa=?,LocalArquivo=?,CBco=? Where CBCo=2 and SeqRemessa=5".
				Php = "UPDATE Bco_Rm SET " & oSql & " Where CBCo=" & CBco & " and SeqRemessa=" & SeqRemessa

				.CommandText = Php
				.Transaction = _transacao
				.ExecuteNonQuery()
				.Parameters.Clear()
			End With
			_transacao.Commit() 'comita 
			registrar = True  'tudo obteve sucesso
			Return registrar
		Catch ex As Exception 'excecao
			If _transacao IsNot Nothing Then
				_transacao.Rollback()
			End If
			Throw New Exception(ex.Message)
		Finally
			' Runs on both the success and the failure path, releasing the transaction, command
			' and connection.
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
