' Counts the receivables in ARECEBER by due date against a reference day. It returns one row
' holding the total and how many fall before, on and after that day. The method connects through
' Loguin.DAL.Conexao and builds a Jet SQL string with the day as a #MM/dd/yyyy# literal. It then
' loads the reader into a new DataTable, and Finally disposes the command and calls Desconectar
' whether or not the query failed.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades


Public Class ObterAreceberVencido_VenceHoje_AvencerDao
    Dim dt As DataTable
    Dim Command As New OleDbCommand
    Dim _oledap As OleDbDataAdapter = Nothing

    ''' <summary>
    ''' Without dataParametro the reference day is today; both branches build the same query from
    ''' different dates.
    ''' </summary>
    Public Function ObterAreceberVencido_VenceHoje_Avencer(Optional ByVal dataParametro As Date? = Nothing) As DataTable
        Try
            dt = Nothing
            Command = New OleDbCommand
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            Dim MySql As String = ""

            If (Not dataParametro.HasValue) Then
                Dim D1 = ""
                ' The ShortDate round trip through FormatDateTime and CDate drops the time of day,
                ' so DVenc is compared with midnight.
                Dim DiaAtual As Date = CDate(FormatDateTime(Date.Now, DateFormat.ShortDate))
                D1 = "#" & DiaAtual.ToString("MM/dd/yyyy") & "#"

                ' Each IIf yields 1 or 0 per row, so the Sums are counts. Three rows due earlier,
                ' one on the day and two later give TOTAL GERAL 6, TOTAL VENCIDO 3, VENCE HOJE 1
                ' and A VENCER 2.
                MySql = "SELECT Count(*) AS [TOTAL GERAL], Sum(IIf([AReceber].[DVenc]<" & D1 _
                    & ",1,0)) AS [TOTAL VENCIDO], " _
                    & " Sum(IIf([AReceber].[DVenc]=" & D1 & ",1,0)) AS [VENCE HOJE], Sum(IIf([AReceber].[DVenc]>" & D1 _
                    & ",1,0)) AS [A VENCER] " _
                    & " FROM ARECEBER;"
            Else
                Dim D1 = ""
                Dim DiaAtual As Date = CDate(FormatDateTime(dataParametro.Value, DateFormat.ShortDate))
                D1 = "#" & DiaAtual.ToString("MM/dd/yyyy") & "#"

                MySql = "SELECT Count(*) AS [TOTAL GERAL], Sum(IIf([AReceber].[DVenc]< " & D1 _
               & ",1,0)) AS [TOTAL VENCIDO], " _
               & " Sum(IIf([AReceber].[DVenc]= " & D1 & " ,1,0)) AS [VENCE HOJE], Sum(IIf([AReceber].[DVenc]> " & D1 _
               & " ,1,0)) AS [A VENCER] " _
               & " FROM ARECEBER;"

            End If

            Command.CommandText = MySql
            Dim dr = Command.ExecuteReader()
            dt = New DataTable
            dt.Load(dr)
            dr.Close()

            Return dt

        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the original message text.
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
