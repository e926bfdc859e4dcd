' Returns the CX_CAIXA rows whose DMov equals the current day. They are read into a new DataTable,
' and Finally disposes the command and closes the connection.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades

Public Class ObterInformacaoPosicaoDoCaixaDao
    Dim Dt As DataTable
    Dim Command As New OleDbCommand
    Dim _oledap As OleDbDataAdapter = Nothing

    Public Function ObterInformacaoPosicaoDoCaixa() As DataTable
        Try
            Dim DiaAtual = ""
            ' Only the date part reaches the SQL through the MM/dd/yyyy format, and the #...#
            ' literal stands for midnight. A DMov stored with a time of day therefore does not
            ' match.
            Dim DataAtual As Date = Date.Now

            DiaAtual = "#" & DataAtual.ToString("MM/dd/yyyy") & "#"

            Command = New OleDbCommand
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            Dim MySqlX As String = ""

            ' Select * returns every CX_CAIXA column, so the table's shape follows the database
            ' table.
            MySqlX = " Select *  From CX_CAIXA WHERE CX_CAIXA.DMOv = " & DiaAtual
            Command.CommandText = MySqlX
            Dim dr = Command.ExecuteReader()
            Dim DTx = New DataTable
            DTx.Load(dr)
            dr.Close()

            ' With no row for today, the returned table is empty.
            Return DTx
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

            If _oledap IsNot Nothing Then
                _oledap.Dispose()
                _oledap = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Loguin.DAL.Conexao.Desconectar()

        End Try
    End Function
End Class
