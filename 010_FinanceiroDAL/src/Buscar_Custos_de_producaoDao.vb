' Queries the CUSTOS_DE_PRODUCAO table over OLE DB in three ways: a filtered listing, and two
' date-bounded sums grouped by base account and date. Each method first opens the shared
' connection with Conectar. It then fills the single Command field with SQL text and positional
' parameters, reads the result into a new DataTable, and in Finally disposes the adapter and
' command before calling Desconectar. The Finally block disposes Command and sets it to Nothing,
' and nothing recreates it, so each instance runs one query. Errors reach callers as a plain
' Exception carrying only the original message.
Imports System.Data.OleDb
Imports Loguin.DAL.Conexao
Imports Solar.Core


Public Class Buscar_Custos_de_producaoDao


    ''' <summary>
    ''' Result table for the two summing methods; the listing method builds its own local table
    ''' instead.
    ''' </summary>
    Dim Dt As DataTable
    ''' <summary>
    ''' Only the summing methods create an adapter; every Finally disposes it and resets it to
    ''' Nothing.
    ''' </summary>
    Dim da As OleDbDataAdapter = Nothing
    ''' <summary>
    ''' Created once with the instance and disposed and cleared in Finally, so a second call on the
    ''' same instance finds it Nothing; parameters added here all belong to that one query.
    ''' </summary>
    Dim Command As OleDbCommand = New OleDbCommand()


    ''' <summary>
    ''' Returns the rows that match every filter given, ordered by id. A text filter is skipped when
    ''' blank, Total and ID when not positive, and the range unless both dates are present; with no
    ''' filters the whole table comes back.
    ''' </summary>
    Public Function Buscar_Custos_de_producao(Optional CContaBase As String = "",
                                   Optional NCOntaBase As String = "",
                                   Optional CConta As String = "",
                                   Optional NCOnta As String = "",
                                   Optional DataInicio As Date? = Nothing,
                                   Optional DataFim As Date? = Nothing,
                                   Optional DESCRICAO As String = "",
                                   Optional Total As Double = 0,
                                   Optional ID As Integer = 0) As DataTable
        Try
            Dim Sql As String = ""
            Conectar()
            Command.Connection = connection
            Command.CommandType = CommandType.Text
            ' Column 0 holds the condition text and column 1 its placeholder or literal; an empty
            ' column 1 leaves the row out. Rows are joined in index order, which matches the order
            ' parameters are added below, as OLE DB binds parameters by position, not by name.
            Dim arr(8, 1) As Object
            Dim num As Integer = 0

            Dim Where As Object = ""
            Dim numConvert As String
            Dim InicioConverter As Date
            Dim dataConvertida As String
            Dim FimConverter As Date

            ' The range is written into the SQL as literals, so it takes no parameter slot.
            If DataInicio.HasValue AndAlso DataFim.HasValue Then


                arr(0, 0) = " Data Between "
                dataConvertida = ""
                ' FormatDateTime yields text that is converted back to Date with the time at
                ' midnight, so Between compares whole days at both ends.
                InicioConverter = FormatDateTime(DataInicio.Value, DateFormat.ShortDate)
                numConvert = ""
                FimConverter = FormatDateTime(DataFim.Value, DateFormat.ShortDate)

                ' Access reads # date literals month first, hence the MM/dd/yyyy pattern.
                dataConvertida = "#" & InicioConverter.ToString("MM/dd/yyyy") & "#"
                numConvert = "#" & FimConverter.ToString("MM/dd/yyyy") & "#"
                arr(0, 1) = dataConvertida & " and " & numConvert
            Else

                arr(0, 1) = ""
            End If
            arr(1, 0) = "CContaBase = "
            If CContaBase.Trim <> "" Then

                arr(1, 1) = "@CContaBase"

                ' Exact match on the trimmed code.
                Command.Parameters.Add("@CContaBase", OleDbType.Char).Value = CContaBase.Trim
            Else
                arr(1, 1) = ""
            End If
            arr(2, 0) = "NCOntaBase Like "
            If NCOntaBase.Trim <> "" Then

                arr(2, 1) = "@NCOntaBase"
                ' % on both sides matches the text anywhere: searching 'ab' finds 'xaby'.
                Command.Parameters.Add("@NCOntaBase", OleDbType.Char).Value = "%" & NCOntaBase.Trim & "%"
            Else
                arr(2, 1) = ""
            End If
            arr(3, 0) = "CConta = "
            If CConta.Trim <> "" Then

                arr(3, 1) = "@CConta"

                Command.Parameters.Add("@CConta", OleDbType.Char).Value = CConta.Trim
            Else
                arr(3, 1) = ""
            End If
            arr(4, 0) = "NCOnta Like "
            If NCOnta.Trim <> "" Then

                arr(4, 1) = "@NCOnta"

                Command.Parameters.Add("@NCOnta", OleDbType.Char).Value = "%" & NCOnta.Trim & "%"
            Else
                arr(4, 1) = ""
            End If



            arr(5, 0) = "DESCRICAO Like "
            If DESCRICAO.Trim <> "" Then

                arr(5, 1) = "@DESCRICAO"

                Command.Parameters.Add("@DESCRICAO", OleDbType.Char).Value = "%" & DESCRICAO.Trim & "%"
            Else
                arr(5, 1) = ""

            End If
            arr(6, 0) = "Total = "
            ' Only a positive amount is filtered, so rows cannot be selected by a Total of 0.
            If Val(Total) > 0 Then

                arr(6, 1) = "@Total"

                Command.Parameters.Add("@Total", OleDbType.Double).Value = Total
            Else
                arr(6, 1) = ""
            End If
            arr(7, 0) = "ID = "
            If Val(ID) > 0 Then

                arr(7, 1) = "@ID"

                Command.Parameters.Add("@ID", OleDbType.Integer).Value = ID
            Else
                arr(7, 1) = ""
            End If

            ' Trace: with only CConta and ID given, Where becomes 'CConta = @CConta And ID = @ID
            ' And ' before trimming.
            Dim j As Integer = 0
            Do While j <= 8
                If arr(j, 1) <> "" Then
                    num = num + 1
                    Where = Where & arr(j, 0) & arr(j, 1) & " And "
                End If
                j = j + 1
            Loop
            If Where.ToString <> "" Then
                ' Dropping the last five characters removes the trailing ' And ', leaving 'WHERE
                ' CConta = @CConta And ID = @ID'; an empty Where stays empty and no WHERE is
                ' written.
                Where = "WHERE " & Left(Where, Len(Where) - 5)
            End If

            Sql = "SELECT * FROM CUSTOS_DE_PRODUCAO " & Where & " order by id"
            Command.CommandText = Sql

            ' The reader is loaded and closed before returning; the connection is closed later in
            ' Finally.
            Dim dr As OleDbDataReader = Command.ExecuteReader
            Dim dataTable As DataTable = New DataTable()
            dataTable.Load(dr)
            dr.Close()
            Return dataTable






        Catch ex As Exception
            ' The original exception type and stack trace are not passed on, only the message.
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
            Desconectar()
        End Try
    End Function
    ''' <summary>
    ''' Sums Total per base account and date, so the result has one SumOfTotal row per date rather
    ''' than a single total. op 0 filters base accounts that start with CContaBase, and op 1 uses
    ''' two fixed prefixes. The date range follows the last 'and' of HAVING, so both dates are
    ''' expected.
    ''' </summary>
    Function Buscar_Totalizados(Optional CContaBase As String = "", Optional op As Byte = 0, Optional dIni As Date? = Nothing, Optional dFim As Date? = Nothing) As DataTable
        Try
            Dim Sql As String = ""
            Conectar()
            Command.Connection = connection
            Command.CommandType = CommandType.Text
            Dim bus As String = ""
            If dIni.HasValue AndAlso dFim.HasValue Then
                bus = " Data Between "
                Dim dataConvertida As String = ""
                Dim InicioConverter As Date = FormatDateTime(dIni.Value, DateFormat.ShortDate)
                Dim numConvert As String = ""
                Dim FimConverter As Date = FormatDateTime(dFim.Value, DateFormat.ShortDate)
                dataConvertida = "#" & InicioConverter.ToString("MM/dd/yyyy") & "#"
                numConvert = "#" & FimConverter.ToString("MM/dd/yyyy") & "#"
                bus += dataConvertida & " and " & numConvert
            End If

            Select Case op
                Case 0
                    ' The filter works in HAVING because CContaBase and Data are both grouping
                    ' columns.
                    Sql = "SELECT  Sum(CUSTOS_DE_PRODUCAO.Total) AS SumOfTotal  FROM CUSTOS_DE_PRODUCAO    GROUP BY  CUSTOS_DE_PRODUCAO.CContaBase,Data   HAVING CUSTOS_DE_PRODUCAO.CContaBase Like   @CContaBase and " & bus
                    ' Only a trailing % is added, making a prefix match: '1.1' matches both
                    ' '1.1.1' and '1.10'.
                    Command.Parameters.Add("@CContaBase", OleDbType.VarChar).Value = CContaBase.Trim & "%"
                Case 1

                    Sql = " SELECT  Sum(CUSTOS_DE_PRODUCAO.Total) AS SumOfTotal     FROM CUSTOS_DE_PRODUCAO     GROUP BY  CUSTOS_DE_PRODUCAO.CContaBase,Data      HAVING (CUSTOS_DE_PRODUCAO.CContaBase Like   '1.1.1%' or CUSTOS_DE_PRODUCAO.CContaBase Like   '1.2.2%')  and " & bus


            End Select



            Command.CommandText = Sql
            ' Fill leaves the already open connection open; Desconectar closes it in Finally.
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable


            da.Fill(Dt)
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
            Desconectar()
        End Try
    End Function

    ''' <summary>
    ''' Same grouping as Buscar_Totalizados, but it also returns CConta and NCOnta, so sums split
    ''' per account within each base account and date. op 2 drops the base-account filter and
    ''' returns the base-account columns as well.
    ''' </summary>
    Function Buscar_Totalizados_individual(Optional CContaBase As String = "", Optional op As Byte = 0, Optional dIni As Date? = Nothing, Optional dFim As Date? = Nothing) As DataTable
        Try
            Dim Sql As String = ""
            Conectar()
            Command.Connection = connection
            Command.CommandType = CommandType.Text
            Dim bus As String = ""
            If dIni.HasValue AndAlso dFim.HasValue Then
                bus = " Data Between "
                Dim dataConvertida As String = ""
                Dim InicioConverter As Date = FormatDateTime(dIni.Value, DateFormat.ShortDate)
                Dim numConvert As String = ""
                Dim FimConverter As Date = FormatDateTime(dFim.Value, DateFormat.ShortDate)
                dataConvertida = "#" & InicioConverter.ToString("MM/dd/yyyy") & "#"
                numConvert = "#" & FimConverter.ToString("MM/dd/yyyy") & "#"
                bus += dataConvertida & " and " & numConvert
            End If

            Select Case op
                Case 0
                    Sql = "SELECT CConta,NCOnta,Sum(CUSTOS_DE_PRODUCAO.Total) AS SumOfTotal  FROM CUSTOS_DE_PRODUCAO    GROUP BY CConta,NCOnta,CUSTOS_DE_PRODUCAO.CContaBase,Data   HAVING CUSTOS_DE_PRODUCAO.CContaBase Like   @CContaBase and " & bus
                    ' Prefix match, as in Buscar_Totalizados.
                    Command.Parameters.Add("@CContaBase", OleDbType.VarChar).Value = CContaBase.Trim & "%"
                Case 1

                    Sql = " SELECT CConta,NCOnta,Sum(CUSTOS_DE_PRODUCAO.Total) AS SumOfTotal     FROM CUSTOS_DE_PRODUCAO     GROUP BY CConta,NCOnta,CUSTOS_DE_PRODUCAO.CContaBase,Data      HAVING (CUSTOS_DE_PRODUCAO.CContaBase Like   '1.1.1%' or CUSTOS_DE_PRODUCAO.CContaBase Like   '1.2.2%')  and " & bus

                Case 2

                    ' With no account filter, HAVING here holds only the date range.
                    Sql = " SELECT CCOntaBase, NCOntaBase,CConta,NCOnta,Sum(CUSTOS_DE_PRODUCAO.Total) AS SumOfTotal     FROM CUSTOS_DE_PRODUCAO     GROUP BY CCOntaBase, NCOntaBase,CConta,NCOnta,CUSTOS_DE_PRODUCAO.CContaBase,Data      HAVING    " & bus

            End Select



            Command.CommandText = Sql
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable


            da.Fill(Dt)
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
            Desconectar()
        End Try
    End Function
End Class
