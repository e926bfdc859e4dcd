' Inserts one row into Bco_Rm with only the arguments that carry a value, in its own ReadCommitted
' transaction on the shared Conexao connection. A matrix pairs each column name with either a "?"
' placeholder or an empty string. Two passes over it, in the same row order, build the column list
' and the VALUES list, so the positional OleDb parameters added alongside match the placeholders.
' The connection is closed in Finally, and any failure rolls back and reaches the caller as a
' plain Exception with the original message.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL
Imports Extencoes_Solar.Solar.Extencao

Public Class AdcionarSequenciaRemessaDao


    Dim _transacao As OleDbTransaction = Nothing
    Dim _retvalor As Boolean = False
    Dim Command As New OleDbCommand

    Public Function AdcionarSequenciaRemessa(SeqRemessa As Integer, LocalArquivo As String, CBco As Integer) As Boolean
        AdcionarSequenciaRemessa = False

        Try

            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim QRY As String = ""

                ' Row 3 is never filled, so its empty element compares equal to "" in the loops
                ' below and is skipped.
                Dim Matriz(3, 1)
                Dim Contador As Integer = 0
                Dim Campo As Object = ""
                Dim Valores As Object = ""

                Matriz(0, 0) = "SeqRemessa"
                ' A sequence number of zero or less leaves the column out of the INSERT, so the
                ' table's default applies to it.
                If Val(SeqRemessa) > 0 Then
                    Matriz(0, 1) = "?"
                    .Parameters.AddWithValue("?", SeqRemessa)
                Else
                    Matriz(0, 1) = ""
                End If

                Matriz(1, 0) = "LocalArquivo"
                If LocalArquivo.Trim() <> "" Then
                    Matriz(1, 1) = "?"
                    ' The path is cut to its first 255 characters before it is bound.
                    .Parameters.AddWithValue("?", Left(LocalArquivo, 255))
                Else
                    Matriz(1, 1) = ""
                End If


                Matriz(2, 0) = "CBco"
                If Val(CBco) > 0 Then
                    Matriz(2, 1) = "?"
                    .Parameters.AddWithValue("?", CBco)
                Else
                    Matriz(2, 1) = ""
                End If

                Dim x As Integer

                ' Example: SeqRemessa 12, LocalArquivo "C:\r.rem", CBco 0 give Campo
                ' "SeqRemessa,LocalArquivo,". Once the trailing comma is stripped, the statement
                ' is INSERT INTO Bco_Rm (SeqRemessa,LocalArquivo) VALUES (?,?), with the two
                ' parameters bound in that order.
                For i As Integer = 0 To 3
                    If Matriz(i, 1) <> "" Then
                        Campo &= Matriz(i, 0) & ","
                    End If
                Next

                x = Campo.ToString.Length - 1
                If Right(Campo, 1) = "," Then Campo = Left(Campo, x)


                For i As Integer = 0 To 3
                    If Matriz(i, 1) <> "" Then
                        Valores &= Matriz(i, 1) & ","
                    End If
                Next

                x = Valores.ToString.Length - 1
                If Right(Valores, 1) = "," Then Valores = Left(Valores, x)


                QRY = "INSERT  INTO  Bco_Rm  (" & Campo & ")" & " VALUES (" & Valores & ")"

                .CommandText = QRY
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With

            _transacao.Commit()
            _retvalor = True

            AdcionarSequenciaRemessa = True
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' The command is disposed and the field set to Nothing, so each instance serves one
            ' call; create a new instance for each insert.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

End Class
