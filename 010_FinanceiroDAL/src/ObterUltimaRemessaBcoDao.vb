' Works out the next remittance sequence number for a bank code by reading the highest SeqRemessa
' stored for it in Bco_Rm and adding one. Before that query it probes the table with a full
' select. If the probe throws, it creates Bco_Rm inside a committed transaction and ignores any
' error from that step. Every path reuses the class-level Command and the Conexao connection, and
' the Finally block releases both.
Imports System.Data.OleDb
Imports System.Data
Imports Loguin.DAL

Public Class ObterUltimaRemessaBcoDao
    Private Command As Object = New OleDbCommand()
    Private da As OleDbDataAdapter = New OleDbDataAdapter()
    Private Dt As DataTable
    Private _transacao As OleDbTransaction = Nothing

    Public Function ObterUltimaRemessaBco(ByVal cbco As Integer) As Integer

        ' This is the value returned when no row is read or when the maximum cannot be converted.
        ObterUltimaRemessaBco = 1
        Try

            Dim dr As Object
            Dim sql As String

            ' Any failure here, such as the table not existing yet, falls through to the CREATE
            ' TABLE attempt below.
            Try

                Command = New OleDbCommand()
                Conexao.Conectar()
                Command.Connection = Conexao.connection
                sql = ""
                sql = "SELECT * from Bco_Rm"
                Command.CommandText = sql
                da = New OleDbDataAdapter(Command)
                Dt = New DataTable
                da.Fill(Dt)

            Catch ex As Exception
                Try
                    Command = New OleDbCommand()
                    Conexao.Conectar()
                    Command.Connection = Conexao.connection
                    _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
                    sql = ""
                    sql = "CREATE TABLE Bco_Rm (SeqRemessa integer,CBco Integer, LocalArquivo text(255))"
                    Command.CommandText = sql
                    Command.Transaction = _transacao
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                    _transacao.Commit()
                Catch
                End Try

            End Try

            Command = New OleDbCommand()
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            sql = ""
            sql = "SELECT Max(Bco_Rm.SeqRemessa) AS MaxRemessa FROM Bco_Rm where cbco=" & Val(cbco)
            Command.CommandText = sql
            dr = Command.ExecuteReader
            Do While dr.Read
                Try
                    ' Max over no matching rows yields Null, so CInt throws and the catch keeps 1.
                    ' Stored values 3 and 7 for the bank give 8.
                    ObterUltimaRemessaBco = CInt(dr("MaxRemessa")) + 1
                Catch ex As Exception
                    ObterUltimaRemessaBco = 1
                End Try
            Loop
            dr.Close()
            Command.Dispose()

        Catch exp As Exception
            Throw New Exception(exp.Message)
        Finally
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

End Class
