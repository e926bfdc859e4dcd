' Totals paid amounts from CX_PAGAS per calendar month, optionally limited to a date range on a
' caller-chosen column. A Jet derived table sums PAGO per distinct value of that column. The outer
' query filters those totals and regroups them by Month(). The reader is loaded into a new
' DataTable, and Finally disposes the command and disconnects.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao
Imports Solar.Core


Public Class ObterContasPagasMesaMesDao
    Dim Dt As DataTable
    Dim Command As New OleDbCommand
    Dim da As OleDbDataAdapter = Nothing

    Public Function ObterContasPagasMesaMes(Optional ByVal dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing _
                                            , Optional porOnde As String = "DVenc") As DataTable
        Try
            Dim mySQL_ = ""
            Command = New OleDbCommand

            With Command
                Call Loguin.DAL.Conexao.Conectar()
                Command.Connection = Loguin.DAL.Conexao.connection

                .CommandType = CommandType.Text
                Dim DataInicio As String
                Dim DataFim As String
                Dim Datas(1, 1)

                Dim and_ As Integer = 0
                Dim and_Clausull = ""

                ' porOnde is spliced into the SELECT, the inner GROUP BY and Month(), so anything
                ' but a single word is rejected.
                If porOnde Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(porOnde, "^\w+$") Then
                    Throw New ArgumentException("Coluna inválida.")
                End If

                ' Both bounds are required. Without them the whole table is summed, and times are
                ' dropped by the ShortDate round trip.
                If dInicio.HasValue AndAlso dTFim.HasValue Then

                    Datas(0, 0) = porOnde & " Between "
                    DataInicio = ""
                    Dim dinicio2 = CDate(FormatDateTime(dInicio, DateFormat.ShortDate))
                    DataFim = ""
                    Dim dFim2 = CDate(FormatDateTime(dTFim, DateFormat.ShortDate))
                    DataInicio = "#" & dinicio2.ToString("MM/dd/yyyy") & "#"
                    DataFim = "#" & dFim2.ToString("MM/dd/yyyy") & "#"

                    Datas(0, 1) = DataInicio & " and " & DataFim

                Else

                    Datas(0, 1) = ""
                End If

                Dim i As Integer = 0

                For i = 0 To 1
                    If Datas(i, 1) <> "" Then
                        and_ = and_ + 1

                        and_Clausull &= Datas(i, 0) & Datas(i, 1) & " And "

                    End If
                Next i

                If and_Clausull.ToString() <> "" Then
                    ' Removing the five-character ' And ' leaves 'WHERE DVenc Between #..# and
                    ' #..#'.
                    and_Clausull = "WHERE " & ExtencaoSolar.Left(CStr(and_Clausull), Len(and_Clausull) - 5)
                End If


                ' The WHERE filters the outer query, after the inner per-value totals exist.
                ' Grouping by Month() alone merges years: 200 paid in one January and 300 in the
                ' next give a single MES 1 row with SOMA_PAG 500.
                mySQL_ = "SELECT Month(" & porOnde & ") AS MES, Sum(TUDO.TOTAL_PAG) AS SOMA_PAG " &
                    " FROM [SELECT  CX_PAGAS." & porOnde &
                    ", SUM(CX_PAGAS.PAGO) AS TOTAL_PAG " &
                    "FROM CX_PAGAS GROUP BY " & porOnde & "]. AS TUDO " & and_Clausull _
                    & " GROUP BY Month(" & porOnde & ");"


                .CommandText = mySQL_
            End With
            ' The reader is fully loaded into the table and closed before the return.
            Dim dr = Command.ExecuteReader()
            Dim Dt = New DataTable
            Dt.Load(dr)
            dr.Close()

            Return Dt

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Call Loguin.DAL.Conexao.Desconectar()

        End Try
    End Function


End Class
