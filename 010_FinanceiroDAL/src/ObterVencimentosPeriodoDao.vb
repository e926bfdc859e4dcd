' Returns a DataSet holding the summed Saldo of payables and of receivables whose due date is
' today or earlier, with each sum labelled in XValor as 'A Pagar' or 'A Receber'.
Imports System.Data.OleDb
Imports System.Data
Imports Loguin.DAL

Public Class ObterVencimentosPeriodoDao

    Private Ds As DataSet
    Private Command As OleDbCommand = New OleDbCommand()
    Private _oledap As OleDbDataAdapter = Nothing

    Public Function ObterVencimentoPeriodo() As DataSet

        Try

            Dim Str_Dt_ As String = ""

            ' DateValue drops the time of day, so the comparison covers whole days. The date goes
            ' into the SQL as a month-first literal between # signs.
            Dim data As DateTime = DateValue(Date.Now)
            Str_Dt_ = "#" + data.ToString("MM/dd/yyyy") & "#"

            Command = New OleDbCommand()
            Conexao.Conectar()
            Command.Connection = Conexao.connection

            Dim sql As String = ""

            ' When no row on one side matches, its Sum comes back as Null in Valor rather than
            ' zero.
            sql = " Select Sum(Apagar.Saldo) as Valor,'A Pagar' as XValor from APAGAR WHERE Apagar.DVenc <= " & Str_Dt_ & " UNION Select Sum(AReceber.Saldo) as Valor, 'A Receber' as XValor  from AReceber WHERE AReceber.DVenc <= " & Str_Dt_

            Command.CommandText = sql
            _oledap = New OleDbDataAdapter(Command)

            Ds = New DataSet()
            _oledap.Fill(Ds)
            Command.Dispose()

            Return Ds

        Catch exp As Exception
            Throw New Exception(exp.Message)

        Finally

            If Not _oledap Is Nothing Then
                _oledap.Dispose()
                _oledap = Nothing
            End If

            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

End Class
