' Counts the payables in Apagar by due date relative to a reference day, which is today when no
' date is passed: all rows, those overdue, those due that day and those still to come. Both
' branches build the same query with the reference day inlined as a #MM/dd/yyyy# literal. The
' single result row is loaded into a new DataTable, and the shared connection is closed in
' Finally.
Imports System.Data.OleDb

Imports Loguin.DAL.Conexao

Public Class ObterPagarVencido_VenceHoje_AvencerDao

    Dim dt As DataTable
    Dim Command As OleDbCommand = New OleDbCommand
    Dim _oledap As OleDbDataAdapter = Nothing

    ''' <summary>
    ''' The result has one row with four counts. A row with no DVenc counts only in TOTAL GERAL,
    ''' because each comparison is Null and IIf then gives 0, so the other three can add up to less
    ''' than the total.
    ''' </summary>
    Function ObterPagarVencido_VenceHoje_Avencer(Optional dataParametro As Date? = Nothing) As DataTable
        Try
            dt = Nothing

            ' Recreated per call, so the instance can be reused after Finally disposes the
            ' previous command.
            Command = New OleDbCommand
            Conectar()
            Command.Connection = connection

            Dim sqlQuery As String = ""

            If Not dataParametro.HasValue Then

                Dim dataConvertida As String = ""

                ' The time of day is dropped, so a DVenc stored as that day at midnight equals the
                ' literal and counts as VENCE HOJE.
                Dim FimConverter As Date = FormatDateTime(Date.Now, DateFormat.ShortDate)
                dataConvertida = "#" & FimConverter.ToString("MM/dd/yyyy") & "#"

                ' Each IIf adds 1 per matching row: with due dates one day before, on and after
                ' the reference day, the counts are 3, 1, 1 and 1.
                sqlQuery = "SELECT Count(*) AS [TOTAL GERAL], Sum(IIf([Apagar].[DVenc]<" & dataConvertida & ",1,0)) AS [TOTAL VENCIDO], " _
                                     & " Sum(IIf([Apagar].[DVenc]=" & dataConvertida & ",1,0)) AS [VENCE HOJE]," _
                                     & " Sum(IIf([Apagar].[DVenc]>" & dataConvertida & ",1,0)) AS [A VENCER] " _
                                     & " FROM Apagar;"
            Else
                Dim dataConvertida As String = ""

                Dim FimConverter As Date = FormatDateTime(dataParametro.Value, DateFormat.ShortDate)
                dataConvertida = "#" & FimConverter.ToString("MM/dd/yyyy") & "#"

                sqlQuery = "SELECT Count(*) AS [TOTAL GERAL], Sum(IIf([Apagar].[DVenc]< " & dataConvertida & ",1,0)) AS [TOTAL VENCIDO], " _
                                   & " Sum(IIf([Apagar].[DVenc]= " & dataConvertida & " ,1,0)) AS [VENCE HOJE]," _
                                   & " Sum(IIf([Apagar].[DVenc]> " & dataConvertida & " ,1,0)) AS [A VENCER] " _
                                   & " FROM Apagar;"
            End If

            Command.CommandText = sqlQuery
            Dim dr As OleDbDataReader = Command.ExecuteReader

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
            Desconectar()

        End Try
    End Function
End Class
