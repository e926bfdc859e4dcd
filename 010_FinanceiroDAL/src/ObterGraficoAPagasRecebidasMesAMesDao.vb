' Counts rows in CX_RECEBIDAS and CX_PAGAS per year and month for a month-by-month chart. The
' range is taken from ExtencaoSolar.PrimeiroDiaAno and UltimoDiaAno applied to dataParametro, or
' to the current date when it is omitted. Per-day counts from an inner UNION are regrouped by YEAR
' and MONTH of DMov. The reader is loaded into a new DataTable, and Finally disposes the command
' and disconnects.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades
Imports Solar.Core
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao


Public Class ObterGraficoAPagasRecebidasMesAMesDao

    Dim dt As DataTable

    Dim Command As New OleDbCommand
    Dim _oledap As OleDbDataAdapter = Nothing

    Public Function ObterGraficoAPagasRecebidasMesAMes(Optional ByVal dataParametro As Date? = Nothing) As DataTable
        Try
            dt = Nothing
            Command = New OleDbCommand
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            Dim MySql As String = ""

            If (Not dataParametro.HasValue) Then
                Dim D1 = ""
                ' PrimeiroDiaAno of the current date, with time dropped by the ShortDate round
                ' trip, becomes the lower #MM/dd/yyyy# bound.
                Dim DiaAtual As Date = CDate(FormatDateTime(CDate(ExtencaoSolar.PrimeiroDiaAno(Date.Now)), DateFormat.ShortDate))
                D1 = "#" & DiaAtual.ToString("MM/dd/yyyy") & "#"


                Dim D2 = ""
                ' UltimoDiaAno supplies the upper bound. Between includes it, but only for DMov
                ' values at midnight.
                Dim DiaAtual2 As Date = CDate(FormatDateTime(CDate(ExtencaoSolar.UltimoDiaAno(Date.Now)), DateFormat.ShortDate))
                D2 = "#" & DiaAtual2.ToString("MM/dd/yyyy") & "#"

                ' Each inner row carries one day's count in TOTAL_REC or TOTAL_PAG and 0 in the
                ' other. Summing per year and month means 12 receipts spread over several days of
                ' March give MES 3 with SOMA_REC 12. Months with no movement are missing rather
                ' than zero.
                MySql = "SELECT YEAR(DMov) AS ANO, MONTH(DMov) AS MES, SUM(TOTAL_REC) AS SOMA_REC, SUM(TOTAL_PAG) AS SOMA_PAG " _
                & "FROM " _
                & "(SELECT  DMov, COUNT(*) AS TOTAL_REC, 0 AS TOTAL_PAG FROM CX_RECEBIDAS GROUP BY DMov UNION SELECT  CX_PAGAS.DMov, 0 AS TOTAL_REC, COUNT(*) AS TOTAL_PAG " _
                & "FROM CX_PAGAS GROUP BY DMov) AS TUDO WHERE DMov BETWEEN " & D1 & " AND " & D2 & " GROUP BY YEAR(DMov), MONTH(DMov)"

            Else
                ' Same query, with both bounds computed from dataParametro instead of the current
                ' date.
                Dim D1 = ""
                Dim DiaAtual As Date = CDate(FormatDateTime(CDate(ExtencaoSolar.PrimeiroDiaAno(dataParametro.Value)), DateFormat.ShortDate))
                D1 = "#" & DiaAtual.ToString("MM/dd/yyyy") & "#"


                Dim D2 = ""
                Dim DiaAtual2 As Date = CDate(FormatDateTime(CDate(ExtencaoSolar.UltimoDiaAno(dataParametro.Value)), DateFormat.ShortDate))
                D2 = "#" & DiaAtual2.ToString("MM/dd/yyyy") & "#"

                MySql = "SELECT YEAR(DMov) AS ANO, MONTH(DMov) AS MES, SUM(TOTAL_REC) AS SOMA_REC, SUM(TOTAL_PAG) AS SOMA_PAG " _
                & "FROM " _
                & "(SELECT  DMov, COUNT(*) AS TOTAL_REC, 0 AS TOTAL_PAG FROM CX_RECEBIDAS GROUP BY DMov UNION SELECT  CX_PAGAS.DMov, 0 AS TOTAL_REC, COUNT(*) AS TOTAL_PAG " _
                & "FROM CX_PAGAS GROUP BY DMov) AS TUDO WHERE DMov BETWEEN " & D1 & " AND " & D2 & " GROUP BY YEAR(DMov), MONTH(DMov)"
            End If

            ' The reader is loaded into the table and closed before returning.
            Command.CommandText = MySql
            Dim dr = Command.ExecuteReader()
            dt = New DataTable
            dt.Load(dr)
            dr.Close()

            Return dt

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
