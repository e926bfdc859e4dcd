' Reads rows from the PREVISAO_PR table through the shared Conexao connection and creates that
' table first if a plain select on it fails. A probe select runs first. Its failure is taken as a
' missing table, so a CREATE TABLE is committed in a transaction and control jumps back to
' reconnect and probe again. A filtered select is then built from the optional arguments, and its
' result is loaded into a new DataTable. Finally disposes the adapter and command fields and
' closes the connection.
Imports Key.Entidades
Imports System.Data.OleDb
Imports Loguin.DAL

Public Class ObterPrevisaoPRDao
    Private Dt As DataTable
    Private Command As OleDbCommand = New OleDbCommand()
    Private da As OleDbDataAdapter = Nothing
    Private _transacao As OleDbTransaction = Nothing

    Public Function ObterPrevisaoPR(Optional Tipo As String = "AR", Optional ByVal Doc As String = "", Optional CCLifor As Integer = 0) As DataTable
        Dim CommandTxt As String = ""
        Try
Recomecar:
            Conexao.Conectar()
            Try
                Command.Connection = Conexao.Connection
                Command.CommandType = CommandType.Text
                CommandTxt = "Select * from PREVISAO_PR"
                Command.CommandText = CommandTxt
                da = New OleDbDataAdapter(Command)
                Dt = New DataTable
                ' Any exception from this fill, of whatever cause, is handled as the table being
                ' absent.
                da.Fill(Dt)

            Catch ex As Exception
                _transacao = (Conexao.Connection.BeginTransaction(IsolationLevel.ReadCommitted))
                'Cria a tabela quando ela ainda não existe
                CommandTxt = "CREATE TABLE PREVISAO_PR (ID Autoincrement, Doc Text(15) ,Usuaio Text(15)  ,Tipo Text(2),  DataHora DATETIME ,Previsao DATE ,CClifor INTEGER, NClifor Text(100), Informacoes Memo)"
                Command.CommandText = CommandTxt
                Command.Transaction = _transacao
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
                _transacao.Commit()
                ' Jumps back to reconnect and repeat the probe against the newly created table.
                GoTo Recomecar
            End Try
            Dim Cmd As OleDbCommand = Me.Command
            Conexao.Conectar()
            Me.Command.Connection = Conexao.Connection
            Cmd.CommandType = CommandType.Text
            ' Each row pairs a clause prefix with a parameter name. Row 3 is never set, so its
            ' Nothing compares equal to "" and the loop skips it.
            Dim sFiltro(3, 1) As Object
            Dim iCont As Integer = 0
            Dim sWhere = ""
            sFiltro(0, 0) = "Tipo Like "
            If Tipo.Trim <> "" Then
                sFiltro(0, 1) = "@Tipo"
                ' Parameters are added in the same order as their clauses, because OleDb binds
                ' them by position. With no % wildcards, this Like matches the trimmed value
                ' exactly.
                Cmd.Parameters.Add("@Tipo", OleDbType.Char).Value = Tipo.Trim
            Else
                sFiltro(0, 1) = ""
            End If
            sFiltro(1, 0) = "Doc Like "
            If Doc.Trim <> "" Then
                sFiltro(1, 1) = "@Doc"
                Cmd.Parameters.Add("@Doc", OleDbType.Char).Value = Doc.Trim
            Else
                sFiltro(1, 1) = ""
            End If
            sFiltro(2, 0) = "CCLifor= "
            ' Zero or a negative CCLifor adds no clause and no parameter.
            If Val(CCLifor) > 0 Then
                sFiltro(2, 1) = "@CCLifor"
                Cmd.Parameters.Add("@CCLifor", OleDbType.Integer).Value = CCLifor
            Else
                sFiltro(2, 1) = ""
            End If
            For k As Integer = 0 To 3
                If sFiltro(k, 1) <> "" Then
                    iCont += 1
                    sWhere &= sFiltro(k, 0) & sFiltro(k, 1) & " And "
                End If
            Next
            If sWhere.ToString <> "" Then
                ' Strips the trailing " And " (5 characters). For example, only Tipo="AR" gives
                ' "WHERE Tipo Like @Tipo".
                sWhere = "WHERE " & Left(sWhere, Len(sWhere) - 5)
            End If
            CommandTxt = "Select  *  FROM  PREVISAO_PR  " & sWhere
            Cmd.CommandText = CommandTxt
            Dim dr As OleDbDataReader = Command.ExecuteReader()
            Dt = New DataTable
            Dt.Load(dr)
            dr.Close()
            Return Dt
        Catch ex As exception
            Throw (New Exception(ex.Message))
        Finally
            ' Runs after both a return and a rethrow. It leaves the Command field Nothing and
            ' closes the shared connection.
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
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
