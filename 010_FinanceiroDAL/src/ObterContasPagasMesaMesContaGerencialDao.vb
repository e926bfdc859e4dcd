' Sums payments from CX_PAGAS joined with CX_CONTA per account, optionally limited to a date range
' on a caller-chosen column and to one account code. A Jet derived table, written as [ ... ]. AS
' TUDO, first totals PAGO per date value, account and, in detail mode, document and client. The
' outer query then regroups those totals by month, or by account alone when agrupar is True.
' Filters are collected in a condition array, and the outer query always adds the CCONTA > 0 test.
' The reader is loaded into a new DataTable, and Finally disposes the command and disconnects.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao
Imports Solar.Core


Public Class ObterContasPagasMesaMesContaGerencialDao
    Dim Dt As DataTable
    Dim Command As New OleDbCommand
    Dim da As OleDbDataAdapter = Nothing

    ''' <summary>
    ''' porOnde names the date column used for both the range filter and Month(). A CConta of zero
    ''' or less means no account filter.
    ''' </summary>
    Public Function ObterContasPagasMesaMesContaGerencial(Optional ByVal dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing _
                                                          , Optional porOnde As String = "DVenc", Optional ByVal CConta As Integer = 0 _
                                                          , Optional ByVal agrupar As Boolean = False) As DataTable
        Try
            Dim mySQL_ = ""
            Command = New OleDbCommand

            With Command
                Call Loguin.DAL.Conexao.Conectar()
                Command.Connection = Loguin.DAL.Conexao.connection

                .CommandType = CommandType.Text
                Dim DataInicio As String
                Dim DataFim As String
                Dim Datas(2, 1)

                Dim and_ As Integer = 0
                Dim and_Clausull = ""

                ' porOnde is spliced into the SQL text, so only letters, digits and underscores
                ' pass. Nothing or a value like 'DVenc, x' raises ArgumentException, which the
                ' Catch rewraps as a plain Exception.
                If porOnde Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(porOnde, "^\w+$") Then
                    Throw New ArgumentException("Coluna inválida.")
                End If

                ' The range applies only when both bounds are given, and the ShortDate round trip
                ' drops their times. Between includes both end days.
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

                Datas(1, 0) = "TUDO.CConta = "


                ' For account 7 this adds 'TUDO.CConta = @CConta', with 7 bound as the only
                ' parameter.
                If Val(CConta) > 0 Then
                    Datas(1, 1) = "@CConta"

                    .Parameters.Add("@CConta", OleDbType.Integer).Value = CConta
                Else
                    Datas(1, 1) = ""

                End If


                Dim i As Integer = 0

                ' Row 2 is never assigned, so its Nothing compares equal to an empty string and
                ' adds no condition.
                For i = 0 To 2
                    If Datas(i, 1) <> "" Then
                        and_ = and_ + 1

                        and_Clausull &= Datas(i, 0) & Datas(i, 1) & " And "

                    End If
                Next i

                If and_Clausull.ToString() <> "" Then
                    ' Trims the trailing ' And '. With both filters the result is 'WHERE DVenc
                    ' Between #..# and #..# And TUDO.CConta = @CConta'.
                    and_Clausull = "WHERE " & ExtencaoSolar.Left(CStr(and_Clausull), Len(and_Clausull) - 5)
                End If

                If (agrupar = False) Then
                    ' Detail mode returns one row per account, month, document and client. Month()
                    ' yields only 1 to 12, so a range spanning two years merges the same month of
                    ' both years. The IIf after the clause adds ' WHERE' when no filter was built
                    ' and ' AND' otherwise, so CCONTA > 0 is applied in both cases.
                    mySQL_ = "SELECT TUDO.Doc AS DOC, TUDO.NClifor AS NCLIFOR,TUDO.CCONTA AS CONTA, TUDO.NCONTA AS DESCRICAO, Month(" & porOnde &
                ") AS MES, Sum(TUDO.TOTAL_PAG) AS SOMA_PAG " &
                " FROM [SELECT   CX_PAGAS.Doc, CX_PAGAS.CCONTA ,CX_PAGAS.NCLifor,  CX_CONTA.NCONTA ,CX_PAGAS." & porOnde &
                ", SUM(CX_PAGAS.PAGO) AS TOTAL_PAG " &
                "  FROM   CX_PAGAS INNER JOIN  CX_CONTA ON CX_PAGAS.CCONTA =  CX_CONTA.CCONTA  GROUP BY " & porOnde & ",  " & "CX_PAGAS.CCONTA, CX_CONTA.NCONTA, CX_PAGAS.Doc , CX_PAGAS.NClifor]. AS TUDO " & and_Clausull _
                                                & IIf(and_Clausull.ToString() = "", " WHERE", " AND") & " ((TUDO.CCONTA)>0) " _
                                                & " GROUP BY TUDO.CCONTA, TUDO.NCONTA, Month(" & porOnde & "),TUDO.Doc , TUDO.NClifor;"

                Else
                    ' Grouped mode drops month, document and client. Payments of 100 and 50 to one
                    ' account in different months give a single row with SOMA_PAG 150.
                    mySQL_ = "SELECT TUDO.CCONTA AS CONTA, TUDO.NCONTA AS DESCRICAO, Sum(TUDO.TOTAL_PAG) AS SOMA_PAG " &
                " FROM    [SELECT  CX_PAGAS.CCONTA ,  CX_CONTA.NCONTA ,CX_PAGAS." & porOnde &
                ", SUM(CX_PAGAS.PAGO) AS TOTAL_PAG    FROM   CX_PAGAS INNER JOIN  CX_CONTA ON CX_PAGAS.CCONTA =  CX_CONTA.CCONTA  GROUP BY " & porOnde & ",  " & "CX_PAGAS.CCONTA, CX_CONTA.NCONTA]. AS TUDO " & and_Clausull _
                                                & IIf(and_Clausull.ToString() = "", " WHERE", " AND") & " ((TUDO.CCONTA)>0) " _
                                                & " GROUP BY TUDO.CCONTA, TUDO.NCONTA;"

                End If

                .CommandText = mySQL_
            End With
            ' The reader runs only after the With block has set the text and any parameter. It is
            ' fully loaded and closed before returning, so the caller holds disconnected data.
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
