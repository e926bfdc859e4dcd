' Deletes PARCELA rows whose Doc matches a document number on its first nine characters, in its
' own ReadCommitted transaction on the shared Conexao connection. The WHERE clause comes from a
' name/placeholder matrix. A blank document leaves the clause empty, and the method then throws
' instead of running a DELETE with no WHERE clause. Errors roll back and reach the caller as a
' plain Exception with the original message.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL

Public Class ExcluirParcelasDao

    Dim _transacao As OleDbTransaction = Nothing
    Dim resultado As Boolean = False
    Dim Command As New OleDbCommand

    Public Function ExcluirParcelas(doc As String) As Boolean
        ExcluirParcelas = False

        Try

            With Command
                Conexao.Conectar()
                _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
                Command.Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim Matriz(1, 1)
                Dim Contador As Integer = 0
                Dim Valores As Object = ""

                Matriz(0, 0) = "left(Doc,9) Like "
                If doc.Trim() <> "" Then
                    Matriz(0, 1) = "@Doc"
                    ' Example: doc "ABC123456-01" binds "%ABC123456%", which matches rows whose
                    ' left(Doc,9) contains ABC123456. The emptiness test trims, but the pattern
                    ' uses the untrimmed doc, so leading spaces become part of it.
                    .Parameters.Add("@Doc", OleDbType.Char).Value = "%" & Left(doc, 9) & "%"
                Else
                    Matriz(0, 1) = ""
                End If
                For i As Integer = 0 To 1
                    If Matriz(i, 1) <> "" Then
                        Contador = Contador + 1
                        Valores &= Matriz(i, 0) & Matriz(i, 1) & " And "
                    End If
                Next

                If Valores.ToString() <> "" Then
                    Valores = "WHERE " & Left(Valores, Len(Valores) - 5) '5 Por Causa do " And "
                End If

                ' Reached only for a blank doc. The Catch below rolls back and rethrows this
                ' message.
                If Valores.ToString() = "" AndAlso Contador <= 0 Then
                    ExcluirParcelas = False
                    Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbCrLf & "Não Iremos Prosseguir com a Exclusão.")
                End If

                Dim QRY As String = "Delete  from PARCELA " & Valores
                .CommandText = QRY


                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
                _transacao.Commit()
            End With

            ExcluirParcelas = True
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' The command is disposed and the field cleared, so each instance serves one call;
            ' create a new instance for each deletion.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function



End Class
