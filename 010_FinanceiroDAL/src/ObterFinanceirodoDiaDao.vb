' Builds a chart dataset from four Sum queries. Two are the open Saldo totals of APAGAR and
' AReceber; the other two are the amounts paid and received today in CX_PAGAS and CX_RECEBIDAS. It
' fills a DataSet through an OleDbDataAdapter, whose first table has Valor and XValor columns.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades

Public Class ObterFinanceirodoDiaDao

    Private Ds As DataSet
    Private _oledap As OleDbDataAdapter = Nothing
    Dim Command As New OleDbCommand

    Public Function ObterFinanceiroDiaGraficos() As DataSet
        Try

            Dim Data As String = ""
            ' The string round trip through DateValue keeps only the date, so the DMov equality
            ' matches only values stored at midnight of today.
            Dim DatInic As Date = CDate(DateValue(CDate(Date.Now.ToString)))

            Data = "#" & DatInic.ToString("MM/dd/yyyy") & "#"
            Command = New OleDbCommand
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            Dim MySqlX As String = ""

            ' Each branch returns one row labelled by XValor. Because the labels differ, UNION
            ' keeps all four rows, and a branch with no matching rows gives a null Valor instead
            ' of vanishing.
            MySqlX = " Select Sum(Apagar.Saldo) as Valor, 'A Pagar' as XValor from APAGAR" _
            & " UNION Select Sum(AReceber.Saldo) as Valor, 'A Receber' as XValor from AReceber" _
            & " UNION Select Sum(CX_PAGAS.Pago) as Valor, 'Pagas' as XValor from CX_PAGAS WHERE CX_PAGAS.DMov = " & Data _
            & " UNION Select Sum(CX_RECEBIDAS.Recebido) as Valor,  'Recebidas' as XValor from CX_RECEBIDAS WHERE CX_RECEBIDAS.DMov = " & Data
            Command.CommandText = MySqlX

            _oledap = New OleDbDataAdapter(Command)
            Ds = New DataSet
            _oledap.Fill(Ds)

            Command.Dispose()

            Return Ds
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
