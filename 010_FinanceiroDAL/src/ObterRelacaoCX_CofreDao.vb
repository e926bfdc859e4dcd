' Runs a filtered query over CX_COFRE and returns the rows as a DataTable. Each optional argument
' that carries a value adds one clause to a WHERE list and, except for the date range, one OleDb
' parameter. JoinComCaixa chooses between a plain select and one left-joined to CX_CAIXA and
' CLIFOR. bytTipoCofre appends a test on the first two characters of Origem1.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL.Conexao


Public Class ObterRelacaoCX_CofreDao

    Dim Dt As DataTable
    ''' <summary>
    ''' Finally disposes this field and sets it to Nothing, so an instance of the class serves a
    ''' single call.
    ''' </summary>
    Dim Command As New OleDbCommand
    Dim da As OleDbDataAdapter = Nothing

    ''' <summary>
    ''' An empty string, zero or Nothing turns a filter off. Numeric filters apply only above zero,
    ''' text filters only when non-blank after trimming, and the date range only when both ends are
    ''' given. fechado is nullable so that False can still be used as a filter.
    ''' </summary>
    Public Function ObterRelacaoCX_Caixa_Cofre(Optional Origem1 As String = "", Optional Origem2 As String = "",
    Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing,
    Optional CClifor As Integer = 0, Optional NClifor As String = "", Optional fechado As Boolean? = Nothing,
    Optional Valor As Double = 0.0, Optional OBS As String = "", Optional ID As Integer = 0,
    Optional DC As String = "", Optional JoinComCaixa As Boolean = False, Optional CCx As Integer = 0,
        Optional CUsuario As Integer = 0, Optional Status As String = "", Optional IDCX As Integer = 0,
        Optional ordemMenorParaoMaior As Boolean = False, Optional bytTipoCofre As Byte = 0) As DataTable

        Try

            Dim strSQL As String = ""
            Dim objDR As OleDbDataReader
            Dim objDT As DataTable
            With Command
                Conectar()
                Command.Connection = connection
                .CommandType = CommandType.Text

                ' Column 0 of each row holds a clause prefix and column 1 its placeholder or
                ' literal. The bounds give rows 0 to 14, and row 14 is never filled, so its
                ' Nothing compares equal to an empty string and the loop skips it.
                Dim mCamposQuery(14, 1)
                Dim II As Integer = 0
                Dim Test As Object = ""

                ' Rows are filled in index order and parameters are added in that same order.
                ' OleDb binds parameters by position, not by name, so adding a row or parameter
                ' out of sequence would bind values to the wrong clauses.
                mCamposQuery(0, 0) = "origem1 Like "
                If Origem1.Trim() <> "" Then
                    ' Wrapping in % makes the Like a substring match, so an Origem1 of " ab " is
                    ' bound as "%ab%".
                    mCamposQuery(0, 1) = "@origem1" : .Parameters.Add("@origem1", OleDbType.Char).Value = "%" & Origem1.Trim & "%"
                Else
                    mCamposQuery(0, 1) = ""
                End If
                mCamposQuery(1, 0) = "CClifor= "
                If Val(CClifor) > 0 Then
                    mCamposQuery(1, 1) = "@CClifor" : .Parameters.Add("@CClifor", OleDbType.Integer).Value = CClifor
                Else
                    mCamposQuery(1, 1) = ""
                End If
                mCamposQuery(2, 0) = "Origem2 Like "
                If Origem2.Trim() <> "" Then
                    mCamposQuery(2, 1) = "@Origem2" : .Parameters.Add("@Origem2", OleDbType.Char).Value = "%" & Origem2.Trim & "%"
                Else
                    mCamposQuery(2, 1) = ""
                End If
                mCamposQuery(3, 0) = "NClifor Like "
                If NClifor.Trim() <> "" Then
                    mCamposQuery(3, 1) = "@NClifor" : .Parameters.Add("@NClifor", OleDbType.Char).Value = "%" & NClifor.Trim & "%"
                Else
                    mCamposQuery(3, 1) = ""
                End If
                mCamposQuery(4, 0) = "CX_COFRE.ID= "
                If Val(ID) > 0 Then
                    mCamposQuery(4, 1) = "@ID" : .Parameters.Add("@ID", OleDbType.Integer).Value = ID
                Else
                    mCamposQuery(4, 1) = ""
                End If
                mCamposQuery(5, 0) = "DC Like "
                If DC.Trim() <> "" Then
                    mCamposQuery(5, 1) = "@DC" : .Parameters.Add("@DC", OleDbType.Char).Value = "%" & DC.Trim & "%"
                Else
                    mCamposQuery(5, 1) = ""
                End If
                mCamposQuery(6, 0) = "Valor= "
                If Val(Valor) > 0 Then
                    ' This is an exact match on a Double and applies only to amounts above zero,
                    ' so a zero amount cannot be searched for.
                    mCamposQuery(6, 1) = "@Valor" : .Parameters.Add("@Valor", OleDbType.Double).Value = Valor
                Else
                    mCamposQuery(6, 1) = ""
                End If

                ' With only one end given, row 7 stays unset and no date filter applies. The dates
                ' are inlined as Access #MM/dd/yyyy# literals rather than parameters, so the
                ' positional order of the other parameters is unaffected.
                If dtInicio.HasValue AndAlso dtFim.HasValue Then
                    mCamposQuery(7, 0) = "CX_COFRE.DMov Between "
                    Dim StrdtInicio As String = ""
                    ' FormatDateTime yields the short-date text, which converts back to a Date at
                    ' midnight and drops any time of day. Between then compares against those
                    ' midnights, inclusive at both ends.
                    Dim dataoui As Date = FormatDateTime(dtInicio.Value, DateFormat.ShortDate)
                    Dim StrdtFim As String = ""
                    Dim dataoui2 As Date = FormatDateTime(dtFim.Value, DateFormat.ShortDate)

                    StrdtInicio = "#" & dataoui.ToString("MM/dd/yyyy") & "#"
                    StrdtFim = "#" & dataoui2.ToString("MM/dd/yyyy") & "#"
                    mCamposQuery(7, 1) = StrdtInicio & " and " & StrdtFim
                Else
                    mCamposQuery(7, 1) = ""
                End If
                mCamposQuery(8, 0) = "fechado ="
                If fechado.HasValue Then
                    mCamposQuery(8, 1) = "@fechado"
                    ' This line is reached only when HasValue is True, so an explicit False
                    ' filters for fechado = False instead of being ignored.
                    .Parameters.Add("@fechado", OleDbType.Boolean).Value = fechado
                Else
                    mCamposQuery(8, 1) = ""
                End If
                mCamposQuery(9, 0) = "OBS Like "
                If OBS.Trim() <> "" Then
                    mCamposQuery(9, 1) = "@OBS" : .Parameters.Add("@OBS", OleDbType.Char).Value = "%" & OBS.Trim & "%"
                Else
                    mCamposQuery(9, 1) = ""
                End If
                ' Rows 10 to 13 name CX_CAIXA columns, and CX_CAIXA is in the FROM clause only in
                ' the JoinComCaixa branch.
                mCamposQuery(10, 0) = "CX_CAIXA.Status Like "
                If Status.Trim() <> "" Then
                    mCamposQuery(10, 1) = "@Status" : .Parameters.Add("@Status", OleDbType.Char).Value = "%" & Status.Trim & "%"
                Else
                    mCamposQuery(10, 1) = ""
                End If
                mCamposQuery(11, 0) = "CX_CAIXA.CCx = "
                If Val(CCx) > 0 Then
                    mCamposQuery(11, 1) = "@CCx" : .Parameters.Add("@CCx", OleDbType.Integer).Value = CCx
                Else
                    mCamposQuery(11, 1) = ""
                End If
                mCamposQuery(12, 0) = "CX_CAIXA.CUsuario = "
                If Val(CUsuario) > 0 Then
                    mCamposQuery(12, 1) = "@CUsuario" : .Parameters.Add("@CUsuario", OleDbType.Integer).Value = CUsuario
                Else
                    mCamposQuery(12, 1) = ""
                End If
                mCamposQuery(13, 0) = "CX_CAIXA.ID= "
                If Val(IDCX) > 0 Then
                    mCamposQuery(13, 1) = "@IDCX" : .Parameters.Add("@IDCX", OleDbType.Integer).Value = IDCX
                Else
                    mCamposQuery(13, 1) = ""
                End If


                For Filtros As Integer = 0 To 14 Step 1
                    If mCamposQuery(Filtros, 1) <> "" Then
                        II = II + 1
                        Test = Test & mCamposQuery(Filtros, 0) & mCamposQuery(Filtros, 1) & " And "
                    End If
                Next Filtros
                ' Left drops the trailing " And ", which is five characters. For example, with
                ' only CClifor = 7 the text "CClifor= @CClifor And " becomes "WHERE CClifor=
                ' @CClifor", with 7 as its one parameter.
                If Test.ToString <> "" Then Test = "WHERE " & Left(Test, Len(Test) - 5)
                ' Cofre types 1 and 2 append " and LEFT(...)" below, so with no other filters
                ' WHERE 1=1 gives that text a clause to attach to. Type 0 with no filters gets no
                ' WHERE at all.
                If Test.ToString = "" AndAlso bytTipoCofre > 0 Then Test = "WHERE 1=1"


                ' Only this plain branch honours ordemMenorParaoMaior; the join branch always
                ' sorts by id descending.
                If JoinComCaixa = False Then

                ' Type 1 keeps rows whose Origem1 does not start with PT, and type 2 keeps only
                ' those that do. Any value above 2 leaves strSQL empty.
                Select Case bytTipoCofre

                        Case 0
                            If ordemMenorParaoMaior = False Then
                                strSQL = "Select * FROM CX_COFRE   " & Test & " order by CX_COFRE.id DESC"
                            Else
                                strSQL = "Select * FROM CX_COFRE   " & Test & " order by CX_COFRE.id ASC"
                            End If
                        Case 1
                            If ordemMenorParaoMaior = False Then
                                strSQL = "Select * FROM CX_COFRE   " & Test & " and LEFT(CX_Cofre.Origem1,2) <> 'PT' order by CX_COFRE.id DESC"
                            Else
                                strSQL = "Select * FROM CX_COFRE   " & Test & " and LEFT(CX_Cofre.Origem1,2) <> 'PT' order by CX_COFRE.id ASC"
                            End If
                        Case 2
                            If ordemMenorParaoMaior = False Then
                                strSQL = "Select * FROM CX_COFRE   " & Test & " and LEFT(CX_Cofre.Origem1,2) = 'PT'  order by CX_COFRE.id DESC"
                            Else
                                strSQL = "Select * FROM CX_COFRE   " & Test & " and LEFT(CX_Cofre.Origem1,2) = 'PT'  order by CX_COFRE.id ASC"
                            End If
                    End Select

                Else

                    ' LEFT JOIN keeps every cofre row. A CX_CAIXA row matches only when
                    ' Origem2=Doc, DC=Natu, Origem1, Valor and CCLifor all agree; otherwise the
                    ' added CX_CAIXA columns come back null. FUN supplies Fant looked up by
                    ' CX_CAIXA.CCx.
                    Select Case bytTipoCofre
                        Case 0
                            strSQL = "Select CX_COFRE.*,CX_CAIXA.CCx, CX_CAIXA.Cusuario, CX_CAIXA.CConta,CX_CAIXA.Forma, CX_CAIXA.Status, CX_CAIXA.ID as IDCX , CX_CAIXA.HMOv, FUN.Fant FROM (CX_COFRE    LEFT JOIN CX_CAIXA ON (CX_Cofre.Origem2 = CX_CAIXA.Doc) AND (CX_Cofre.DC = CX_CAIXA.Natu) AND (CX_Cofre.Origem1 = CX_CAIXA.Origem1) AND (CX_Cofre.Valor = CX_CAIXA.Valor)   AND (CX_Cofre.CCLifor = CX_CAIXA.CCliFor)) LEFT JOIN CLIFOR as FUN ON CX_CAIXA.CCx=FUN.CCLifor " & Test & " order by CX_COFRE.id DESC"
                        Case 1
                            strSQL = "Select CX_COFRE.*,CX_CAIXA.CCx, CX_CAIXA.Cusuario, CX_CAIXA.CConta,CX_CAIXA.Forma, CX_CAIXA.Status, CX_CAIXA.ID as IDCX , CX_CAIXA.HMOv, FUN.Fant FROM (CX_COFRE    LEFT JOIN CX_CAIXA ON (CX_Cofre.Origem2 = CX_CAIXA.Doc) AND (CX_Cofre.DC = CX_CAIXA.Natu) AND (CX_Cofre.Origem1 = CX_CAIXA.Origem1) AND (CX_Cofre.Valor = CX_CAIXA.Valor)   AND (CX_Cofre.CCLifor = CX_CAIXA.CCliFor)) LEFT JOIN CLIFOR as FUN ON CX_CAIXA.CCx=FUN.CCLifor " & Test & " and LEFT(CX_Cofre.Origem1,2) <> 'PT'  order by CX_COFRE.id DESC"
                        Case 2
                            strSQL = "Select CX_COFRE.*,CX_CAIXA.CCx, CX_CAIXA.Cusuario, CX_CAIXA.CConta,CX_CAIXA.Forma, CX_CAIXA.Status, CX_CAIXA.ID as IDCX , CX_CAIXA.HMOv, FUN.Fant FROM (CX_COFRE    LEFT JOIN CX_CAIXA ON (CX_Cofre.Origem2 = CX_CAIXA.Doc) AND (CX_Cofre.DC = CX_CAIXA.Natu) AND (CX_Cofre.Origem1 = CX_CAIXA.Origem1) AND (CX_Cofre.Valor = CX_CAIXA.Valor)   AND (CX_Cofre.CCLifor = CX_CAIXA.CCliFor)) LEFT JOIN CLIFOR as FUN ON CX_CAIXA.CCx=FUN.CCLifor " & Test & " and LEFT(CX_Cofre.Origem1,2) = 'PT'  order by CX_COFRE.id DESC"
                    End Select

                End If

                .CommandText = strSQL
            End With

            ' The reader is loaded into a new DataTable and closed before returning, so the
            ' returned table does not depend on the connection that Finally disconnects.
            objDR = Command.ExecuteReader
            objDT = New DataTable
            objDT.Load(objDR)
            objDR.Close()
            Return objDT

        Catch ex As Exception

            ' Only the message survives the rewrap; callers lose the original exception type,
            ' inner exception and stack trace.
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
