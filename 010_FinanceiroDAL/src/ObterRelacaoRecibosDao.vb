' Lists receipts from CX_RECIBO, highest DOC first, filtered by any mix of Tipo, Doc, NClifor, a
' DEmis range and Valor. Each supplied argument adds a clause and a positional OleDb parameter,
' and the date range is inlined as literals. A reader loads the result into a DataTable before
' Finally disposes the command and disconnects.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL.Conexao
Public Class ObterRelacaoRecibosDao


    Dim Dt As DataTable
    ''' <summary>
    ''' Finally disposes this field and sets it to Nothing, so an instance serves a single call.
    ''' </summary>
    Dim Command As New OleDbCommand
    Dim da As OleDbDataAdapter = Nothing

    Public Function ObterRelacaoRecibos(Optional Tipo As String = "", Optional Doc As String = "",
                                        Optional NClifor As String = "", Optional dtInicio As Date? = Nothing,
                                        Optional dtFinal As Date? = Nothing, Optional valor As Double = 0.0) As DataTable

        Dim strSQL As String = ""

        Try

            Dim objDR As OleDbDataReader
            Dim objDT As DataTable
            With Command
                Conectar()
                Command.Connection = connection
                .CommandType = CommandType.Text

                Dim mCamposQuery(5, 1)
                Dim II As Integer = 0
                Dim Test As Object = ""

                ' Tipo and Doc are bound without % wildcards, so their Like matches the whole
                ' trimmed value unless the caller adds wildcards. NClifor below is wrapped in %
                ' and matches anywhere.
                mCamposQuery(0, 0) = "Tipo Like "
                If Tipo.Trim() <> "" Then
                    mCamposQuery(0, 1) = "@Tipo" : .Parameters.Add("@Tipo", OleDbType.Char).Value = Tipo.Trim & ""
                Else
                    mCamposQuery(0, 1) = ""
                End If
                mCamposQuery(1, 0) = "Doc Like "
                If Doc.Trim() <> "" Then
                    mCamposQuery(1, 1) = "@Doc" : .Parameters.Add("@Doc", OleDbType.Char).Value = Doc.Trim & ""
                Else
                    mCamposQuery(1, 1) = ""
                End If

                mCamposQuery(2, 0) = "NClifor Like "
                If NClifor.Trim() <> "" Then
                    mCamposQuery(2, 1) = "@NCLifor" : .Parameters.Add("@NCLifor", OleDbType.Char).Value = "%" & NClifor.Trim & "%"
                Else
                    mCamposQuery(2, 1) = ""
                End If
                ' Row 3 is filled only when both dates exist; otherwise the loop skips its Nothing
                ' entries. The dates are cut to midnight and inlined as #MM/dd/yyyy#, so no
                ' parameter is added and the parameters for rows 0, 1, 2 and 4 keep their
                ' positional order.
                If dtFinal.HasValue AndAlso dtInicio.HasValue Then
                    Dim StrdtInicio As String = ""
                    Dim dataoui As Date = FormatDateTime(dtInicio.Value, DateFormat.ShortDate)
                    Dim StrdtFim As String = ""
                    Dim dataoui2 As Date = FormatDateTime(dtFinal.Value, DateFormat.ShortDate)
                    mCamposQuery(3, 0) = "DEmis Between "
                    If IsDate(dtInicio) AndAlso IsDate(dtFinal) Then
                        StrdtInicio = "#" & dataoui.ToString("MM/dd/yyyy") & "#"
                        StrdtFim = "#" & dataoui2.ToString("MM/dd/yyyy") & "#"
                        mCamposQuery(3, 1) = StrdtInicio & " and " & StrdtFim
                    Else
                        mCamposQuery(3, 1) = ""
                    End If
                End If

                mCamposQuery(4, 0) = "Valor= "
                ' Only positive amounts filter; zero, the default, matches any value.
                If Val(valor) > 0 Then
                    mCamposQuery(4, 1) = "@Valor" : .Parameters.Add("@Valor", OleDbType.Double).Value = valor
                Else
                    mCamposQuery(4, 1) = ""
                End If

                ' Rows are visited in the order their parameters were added, because OleDb binds
                ' by position, and row 5 is never filled. For example, Doc "12" and valor 50 give
                ' "WHERE Doc Like @Doc And Valor= @Valor", bound to "12" and 50.
                For Filtros = 0 To 5 Step 1
                    If mCamposQuery(Filtros, 1) <> "" Then
                        II = II + 1
                        Test = Test & mCamposQuery(Filtros, 0) & mCamposQuery(Filtros, 1) & " And "
                    End If
                Next Filtros

                If Test.ToString <> "" Then Test = "WHERE " & Left(Test, Len(Test) - 5)


                strSQL = "Select  *  FROM  CX_RECIBO  " & Test & " order by DOC DESC"
                .CommandText = strSQL


            End With

            objDR = Command.ExecuteReader
            objDT = New DataTable
            objDT.Load(objDR)
            objDR.Close()
            Return objDT

        Catch ex As Exception

            ' Only the message survives the rewrap; callers lose the original exception type and
            ' stack trace.
            Throw New Exception(ex.Message)

        Finally

            If da IsNot Nothing Then da.Dispose() : da = Nothing

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Desconectar()

        End Try

    End Function

End Class
