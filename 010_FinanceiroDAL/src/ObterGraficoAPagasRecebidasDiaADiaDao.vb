' Counts, per day within a range, how many rows CX_RECEBIDAS and CX_PAGAS hold. The range is taken
' from ExtencaoSolar.PrimeiroDiaMes and UltimoDiaMes applied to dataParametro, or to the current
' date when it is omitted. The bounds become #MM/dd/yyyy# literals. The query runs as a reader
' loaded into a new DataTable, and Finally disposes the command and disconnects.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades
Imports Solar.Core
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao


Public Class ObterGraficoAPagasRecebidasDiaADiaDao

    Dim dt As DataTable

    Dim Command As New OleDbCommand
    Dim _oledap As OleDbDataAdapter = Nothing

    ''' <summary>
    ''' Both branches build identical SQL, differing only in the date passed to the ExtencaoSolar
    ''' helpers.
    ''' </summary>
    Public Function ObterGraficoAPagasRecebidasDiaADia(Optional ByVal dataParametro As Date? = Nothing) As DataTable
        Try
            dt = Nothing
            Command = New OleDbCommand
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            Dim MySql As String = ""

            If (Not dataParametro.HasValue) Then
                Dim D1 = ""
                ' The lower bound is PrimeiroDiaMes of the reference date, with any time dropped
                ' by the ShortDate round trip.
                Dim DiaAtual As Date = CDate(FormatDateTime(CDate(ExtencaoSolar.PrimeiroDiaMes(Date.Now)), DateFormat.ShortDate))
                D1 = "#" & DiaAtual.ToString("MM/dd/yyyy") & "#"


                Dim D2 = ""
                ' The upper bound comes from UltimoDiaMes the same way. Between includes it, but
                ' only for DMov values at midnight.
                Dim DiaAtual2 As Date = CDate(FormatDateTime(ExtencaoSolar.UltimoDiaMes(Date.Now), DateFormat.ShortDate))
                D2 = "#" & DiaAtual2.ToString("MM/dd/yyyy") & "#"

                ' The inner UNION puts receipt counts in TOTAL_REC with 0 for payments, and the
                ' reverse for payments. The outer SUM per DMov merges them: 3 receipts and 2
                ' payments on a day give SOMA_REC 3 and SOMA_PAG 2. The values are row counts, not
                ' amounts. Days with no movement in either table produce no row.
                MySql = "SELECT DMov AS DATA, SUM(TOTAL_REC) AS SOMA_REC, SUM(TOTAL_PAG) AS SOMA_PAG" _
                & " FROM " _
                & "(SELECT  DMov, COUNT(*) AS TOTAL_REC, 0 AS TOTAL_PAG " _
                & "FROM CX_RECEBIDAS GROUP BY DMov UNION SELECT  CX_PAGAS.DMov, 0 AS TOTAL_REC, COUNT(*) AS TOTAL_PAG " _
                & "FROM CX_PAGAS GROUP BY DMov) AS TUDO  WHERE DMov BETWEEN  " & D1 & " AND " & D2 & "GROUP BY DMov"
            Else
                Dim D1 = ""
                Dim DiaAtual As Date = CDate(FormatDateTime(CDate(ExtencaoSolar.PrimeiroDiaMes(dataParametro.Value)), DateFormat.ShortDate))
                D1 = "#" & DiaAtual.ToString("MM/dd/yyyy") & "#"


                Dim D2 = ""
                Dim DiaAtual2 As Date = CDate(FormatDateTime(ExtencaoSolar.UltimoDiaMes(dataParametro.Value), DateFormat.ShortDate))
                D2 = "#" & DiaAtual2.ToString("MM/dd/yyyy") & "#"

                MySql = "SELECT DMov AS DATA, SUM(TOTAL_REC) AS SOMA_REC, SUM(TOTAL_PAG) AS SOMA_PAG" _
                & " FROM " _
                & "(SELECT  DMov, COUNT(*) AS TOTAL_REC, 0 AS TOTAL_PAG " _
                & "FROM CX_RECEBIDAS GROUP BY DMov UNION SELECT  CX_PAGAS.DMov, 0 AS TOTAL_REC, COUNT(*) AS TOTAL_PAG " _
                & "FROM CX_PAGAS GROUP BY DMov) AS TUDO  WHERE DMov BETWEEN  " & D1 & " AND " & D2 & "GROUP BY DMov"

            End If

            ' The reader is fully loaded and closed before the table is returned.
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
