' Checks whether an origin number is already present in one of several finance tables, and
' generates a new prefixed origin number that is not yet present in them. Each public method opens
' a connection with Conectar, binds the class-level OleDbCommand to connection, and closes it with
' Desconectar in its Finally block. Number generation loads every existing origin value of the
' chosen table into a DataTable once. It then builds time-based candidates and tests each one
' against that in-memory copy through a DataView filter until one has no match. The fields
' Command, Dt, da and sNUMERONOVO are overwritten by every call on the instance.
Imports System.Data.OleDb
Imports Loguin.DAL.Conexao
Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar
Public Class VerificarSeoNumeroOrigemEstaUsadoDao
    ''' <summary>
    ''' Declared without an As clause, so the field is typed Object and member calls on it are late
    ''' bound; each method replaces it with a fresh command before use.
    ''' </summary>
    Dim Command = New OleDbCommand()
    Dim Dt As DataTable
    ''' <summary>
    ''' Holds the most recent candidate built by the generation loops; the async method returns it
    ''' from its final line.
    ''' </summary>
    Dim sNUMERONOVO As String = ""
    Dim da As OleDbDataAdapter = Nothing

    ''' <summary>
    ''' Returns True when at least one row holds strNumero in the origin column of the named table.
    ''' The name is trimmed and compared case-sensitively; CX_PAGAS and CX_RECEBIDAS are searched on
    ''' Origem2, while ARECEBER, APAGAR and CX_CAIXA are searched on Origem1.
    ''' </summary>
    Public Function VerificarSeoNumeroOrigemEstaUsado(ByVal strNumero As String, ByVal strTabela As String) As Boolean
        Dim bUsado As Boolean = False
        Try
            Command = New OleDbCommand()
            Conectar()
            Command.Connection = connection
            Dim strSql As String = ""

            If strTabela.Trim = "CX_PAGAS" Then
                strSql = "SELECT Origem2 FROM CX_PAGAS where Origem2 = ?"
            ElseIf strTabela.Trim = "CX_RECEBIDAS" Then
                strSql = "SELECT Origem2 FROM CX_RECEBIDAS where Origem2 = ?"
            ElseIf strTabela.Trim = "ARECEBER" Then
                strSql = "SELECT Origem1 FROM ARECEBER where Origem1 = ?"
            ElseIf strTabela.Trim = "APAGAR" Then
                strSql = "SELECT Origem1 FROM APAGAR where Origem1 = ?"
            ElseIf strTabela.Trim = "CX_CAIXA" Then
                strSql = "SELECT Origem1 FROM CX_CAIXA where Origem1 = ?"
            End If

            Command.CommandText = strSql
            ' OleDb binds "?" placeholders by position, not by name, so this single parameter
            ' fills the only placeholder; a Nothing number is sent as an empty string.
            Command.Parameters.AddWithValue("?", If(strNumero, ""))
            Dim rd = Command.ExecuteReader()
            ' Any returned row sets the flag, so one match or many give the same result.
            While rd.Read()
                bUsado = True
            End While
            rd.Close()
            Command.Dispose()

            Return bUsado

        Catch er As Exception
            ' Callers receive a plain Exception that carries only the message text of the original
            ' error.
            Throw New Exception(er.Message)
        Finally
            ' Finally also runs after the Return above, so the connection is closed and the
            ' command released on both the success path and the error path.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Desconectar()
        End Try
    End Function
    ''' <summary>
    ''' Returns a new origin number for one of six tables. The prefix depends on the table (PG, RB,
    ''' AR, AP, CX, CO), and the loop retries until the candidate is absent from that table's origin
    ''' column.
    ''' </summary>
    Public Function ObterNumeroRandonico(ByVal strTabela As String, Optional ByVal permuta As String = "") As String
        Dim bUsado As Boolean = False
        Try
            Command = New OleDbCommand()
            Conectar()
            Command.Connection = connection
            Dim strSql As String = ""
            Dim strInicial As String = ""

            If strTabela.Trim = "CX_PAGAS" Then
                strSql = "SELECT Origem2 FROM CX_PAGAS"
                strInicial = "PG"
            ElseIf strTabela.Trim = "CX_RECEBIDAS" Then
                strSql = "SELECT Origem2 FROM CX_RECEBIDAS"
                strInicial = "RB"
            ElseIf strTabela.Trim = "ARECEBER" Then
                strSql = "SELECT Origem1 FROM ARECEBER"
                strInicial = "AR"
            ElseIf strTabela.Trim = "APAGAR" Then
                strSql = "SELECT Origem1 FROM APAGAR"
                strInicial = "AP"
            ElseIf strTabela.Trim = "CX_CAIXA" Then
                strSql = "SELECT Origem1 FROM CX_CAIXA"
                strInicial = "CX"
            ElseIf strTabela.Trim = "CX_COFRE" Then
                strSql = "SELECT Origem1 FROM CX_COFRE"
                strInicial = "CO"
            End If
            ' Any non-blank permuta replaces the table prefix with PT, but uniqueness is still
            ' checked against the chosen table; for example, ("APAGAR", "x") yields a PT number
            ' tested only against APAGAR.Origem1.
            If permuta.Trim <> "" Then
                strInicial = "PT"
            End If
            Command.CommandText = strSql
            ' The whole origin column is read once here, and every later candidate is checked
            ' against this snapshot. Rows inserted after the Fill are not seen by the loop.
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable

            da.Fill(Dt)
            Command.Dispose()
            da.Dispose()
            ' A DataView lets each candidate be tested by changing RowFilter, with no further
            ' database round trip.
            Dim dv As DataView = New DataView(Dt)


            If strTabela.Trim = "CX_PAGAS" Then
                Do
                    ' The candidate is derived from the clock in steps. The last three characters
                    ' of the PegaNUmerodeumaString result for the current date-time become a day
                    ' offset, so "245" moves the date 245 days ahead before its long time is
                    ' formatted. That value times the embaralha_numeros result is cut to its last
                    ' four digits, so a product of 123456 gives a 3456-second offset. The shifted
                    ' date-time then goes through PegaNUmerodeumaString and
                    ' Gerar_Codigo_Randonico.
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    ' A Like pattern with no wildcard characters matches only the exact value, so
                    ' this filter is an equality test against the snapshot.
                    dv.RowFilter = "Origem2 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    ' Waiting one second lets Now advance, so the next pass builds a different
                    ' candidate. The loop has no retry limit, and the Sleep blocks the calling
                    ' thread.
                    System.Threading.Thread.Sleep(1000)
                Loop

            ElseIf strTabela.Trim = "CX_RECEBIDAS" Then
                ' Same generation as the CX_PAGAS loop; only the prefix and the filtered column,
                ' Origem2 here, come from the table chosen above.
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem2 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop

            ElseIf strTabela.Trim = "ARECEBER" Then
                ' ARECEBER candidates are tested against Origem1, like the remaining branches
                ' below.
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem1 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop

            ElseIf strTabela.Trim = "APAGAR" Then
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem1 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop

            ElseIf strTabela.Trim = "CX_CAIXA" Then
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem1 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop

            ElseIf strTabela.Trim = "CX_COFRE" Then
                ' CX_COFRE has a generation branch here but no branch in
                ' VerificarSeoNumeroOrigemEstaUsado.
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem1 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop
            End If
        Catch er As Exception
            Throw New Exception(er.Message)
        Finally
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Runs after the Return inside a loop as well, so the connection is closed before the
            ' caller receives the number.
            Desconectar()
        End Try
    End Function
    ''' <summary>
    ''' Same table mapping and candidate construction as ObterNumeroRandonico. The Fill runs on the
    ''' thread pool, and the waits between tries use Task.Delay, so the caller's thread is not
    ''' blocked.
    ''' </summary>
    Public Async Function ObterNumeroRandonicoAsync(ByVal strTabela As String, Optional ByVal permuta As String = "") As Task(Of String)
        Dim bUsado As Boolean = False
        Try
            Command = New OleDbCommand()
            Conectar()
            Command.Connection = connection
            Dim strSql As String = ""
            Dim strInicial As String = ""
            If strTabela.Trim = "CX_PAGAS" Then
                strSql = "SELECT Origem2 FROM CX_PAGAS"
                strInicial = "PG"
            ElseIf strTabela.Trim = "CX_RECEBIDAS" Then
                strSql = "SELECT Origem2 FROM CX_RECEBIDAS"
                strInicial = "RB"
            ElseIf strTabela.Trim = "ARECEBER" Then
                strSql = "SELECT Origem1 FROM ARECEBER"
                strInicial = "AR"
            ElseIf strTabela.Trim = "APAGAR" Then
                strSql = "SELECT Origem1 FROM APAGAR"
                strInicial = "AP"
            ElseIf strTabela.Trim = "CX_CAIXA" Then
                strSql = "SELECT Origem1 FROM CX_CAIXA"
                strInicial = "CX"
            ElseIf strTabela.Trim = "CX_COFRE" Then
                strSql = "SELECT Origem1 FROM CX_COFRE"
                strInicial = "CO"
            End If
            If permuta.Trim <> "" Then strInicial = "PT"
            Command.CommandText = strSql
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable
            ' The lambda uses the da and Dt fields directly, so both must be assigned before this
            ' Await starts.
            Await Task.Run(Sub()
                               da.Fill(Dt)
                           End Sub)
            Command.Dispose()
            da.Dispose()
            Dim dv As DataView = New DataView(Dt)


            If strTabela.Trim = "CX_PAGAS" Then
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem2 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    ' Task.Delay yields while waiting, so Now still advances before the next
                    ' candidate is built.
                    Await Task.Delay(1000)
                Loop

            ElseIf strTabela.Trim = "CX_RECEBIDAS" Then
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem2 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    Await Task.Delay(1000)
                Loop

            ElseIf strTabela.Trim = "ARECEBER" Then
                Do
                    Dim vIniHoraSeg = Right(PegaNUmerodeumaString(FormatDateTime(Date.Now(), vbGeneralDate).ToString()), 3)
                    Dim vHoraSeg = PegaNUmerodeumaString(FormatDateTime(DateAdd("d", CDbl(vIniHoraSeg), Now), DateFormat.LongTime))
                    vHoraSeg = Right((CDbl(vHoraSeg) * Val(embaralha_numeros(CStr(7), False))).ToString(), 4)
                    Dim NomAnti As String = FormatDateTime(DateAdd("s", Val(vHoraSeg), Now), vbGeneralDate)
                    NomAnti = PegaNUmerodeumaString(NomAnti)
                    Dim DataHIoraAtual As String = Gerar_Codigo_Randonico(NomAnti)
                    sNUMERONOVO = strInicial & DataHIoraAtual
                    dv.RowFilter = "Origem1 Like '" + sNUMERONOVO + "'"
                    If dv.Count = 0 Then
                        Return sNUMERONOVO
                    End If
                    Await Task.Delay(1000)
                Loop
            End If
        Catch er As Exception
            Throw New Exception(er.Message)
        Finally
            ' Closes the connection first, then releases the command, adapter and table; this also
            ' runs on the Return paths, and the returned string does not depend on Dt.
            Desconectar()
            Command.Dispose()
            da.Dispose()
            Dt.Dispose()
        End Try
        ' Reached only when none of the table branches above returned from inside its loop.
        Return sNUMERONOVO
    End Function
End Class
