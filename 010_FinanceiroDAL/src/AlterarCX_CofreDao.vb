' Updates one CX_COFRE row, chosen by the ID of the entity the caller places in _CX_COFRE. It runs
' in a read-committed transaction on the shared connection and builds a SET clause only from
' supplied values, with one positional parameter per included column. It commits on success, or
' rolls back and rethrows on failure. The Finally block cleans up the transaction, command and
' connection, and because the command is disposed there, each instance serves a single update.
Option Explicit On

Imports System.Data.OleDb
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
Public Class AlterarCX_CofreDao
    Private _transacao As OleDbTransaction = Nothing
    ''' <summary>
    ''' Holds the new values and the ID of the row to update; it must be set before AlterarCX_Cofre
    ''' is called.
    ''' </summary>
    Public _CX_COFRE As CX_COFRE
    Private Command As OleDbCommand = New OleDbCommand()

    ''' <summary>
    ''' Returns True once the transaction commits; errors are rethrown, so False never reaches the
    ''' caller.
    ''' </summary>
    Public Function AlterarCX_Cofre(Optional TIPO As String = "") As Boolean
        Dim Retorno As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = CommandType.Text
                Dim strSql As String = ""
                ' Rows 0 to 10 hold column and placeholder pairs; row 11 is never filled and is
                ' skipped by the join loop because its placeholder is Nothing.
                Dim ListaSQL(11, 1)
                Dim i1 As Integer = 0
                Dim SqlTOT As Object = ""

                Dim Id As Object = ""

                ListaSQL(0, 0) = "Origem1="
                If _CX_COFRE.Origem1.Trim <> "" Then
                    ListaSQL(0, 1) = "?"
                    ' Text columns are trimmed and cut to their widths before binding: 50 for
                    ' Origem1 and Origem2, 1 for DC and 200 for NClifor, while OBS is only
                    ' trimmed. Parameters follow the ListaSQL row order because OleDb fills "?"
                    ' markers by position.
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_COFRE.Origem1.Trim, 50))
                Else
                    ListaSQL(0, 1) = ""
                End If


                ListaSQL(1, 0) = "CCliFor="
                ' CCliFor and Valor are written only when above zero, so this method cannot store
                ' zero in them.
                If _CX_COFRE.CCLifor > 0 Then
                    ListaSQL(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.CCLifor)
                Else
                    ListaSQL(1, 1) = ""
                End If

                ListaSQL(2, 0) = "Origem2="
                If _CX_COFRE.Origem2.Trim <> "" Then
                    ListaSQL(2, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_COFRE.Origem2.Trim, 50))
                Else
                    ListaSQL(2, 1) = ""
                End If

                ListaSQL(3, 0) = "Dmov="
                If IsDate(_CX_COFRE.DMov) Then
                    ListaSQL(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.DMov)
                Else
                    ListaSQL(3, 1) = ""
                End If
                ListaSQL(4, 0) = "DC="
                If _CX_COFRE.DC.Trim <> "" Then
                    ListaSQL(4, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_COFRE.DC.Trim, 1))
                Else
                    ListaSQL(4, 1) = ""
                End If

                ListaSQL(5, 0) = "Valor="
                If _CX_COFRE.Valor > 0 Then
                    ListaSQL(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Valor)

                Else
                    ListaSQL(5, 1) = ""

                End If

                ListaSQL(6, 0) = "Saldo_ant="
                ' Saldo_ant, Saldo_Atu and fechado are tested only against Nothing, so any other
                ' value, including zero, is written; only an unset value leaves the column
                ' untouched.
                If _CX_COFRE.Saldo_ant IsNot Nothing Then
                    ListaSQL(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Saldo_ant)
                Else
                    ListaSQL(6, 1) = ""
                End If

                ListaSQL(7, 0) = "Saldo_Atu="
                If _CX_COFRE.Saldo_Atu IsNot Nothing Then
                    ListaSQL(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Saldo_Atu)

                Else
                    ListaSQL(7, 1) = ""

                End If
                ListaSQL(8, 0) = "OBS="
                If _CX_COFRE.OBS.Trim <> "" Then
                    ListaSQL(8, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.OBS.Trim)

                Else
                    ListaSQL(8, 1) = ""

                End If

                ListaSQL(9, 0) = "fechado="
                If _CX_COFRE.fechado IsNot Nothing Then
                    ListaSQL(9, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.fechado)
                Else
                    ListaSQL(9, 1) = ""

                End If
                ListaSQL(10, 0) = "NClifor="
                If _CX_COFRE.NClifor.Trim <> "" Then
                    ListaSQL(10, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_COFRE.NClifor.Trim, 200))

                Else
                    ListaSQL(10, 1) = ""

                End If

                ' Joins the included pairs in row order; for example, DC and Valor supplied gives
                ' "DC=?,Valor=?," before the trailing comma is removed below.
                For i1 = 0 To 11
                    If ListaSQL(i1, 1) <> "" Then
                        SqlTOT = SqlTOT & ListaSQL(i1, 0) & ListaSQL(i1, 1) & ","
                    End If

                Next
                Dim MaxGravado As Integer = SqlTOT.ToString.Length - 1
                If ExtencaoSolar.Right(SqlTOT, 1) = "," Then SqlTOT = ExtencaoSolar.Left(SqlTOT, MaxGravado)
                ' The ID is appended as literal text after the SET clause, so only the SET values
                ' are bound parameters.
                strSql = "UPDATE CX_COFRE SET " & SqlTOT & " Where ID=" & _CX_COFRE.ID
                .CommandText = strSql
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()

            End With
            _transacao.Commit()
            Retorno = True
        Catch ex As Exception
            ' On any failure the update is rolled back and a plain Exception carrying only the
            ' original message is thrown.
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

            ' Closes the shared connection whether the update committed or failed.
            Loguin.DAL.Conexao.Desconectar()
        End Try
        Return Retorno
    End Function


End Class
