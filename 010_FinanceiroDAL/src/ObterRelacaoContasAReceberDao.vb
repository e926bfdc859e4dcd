' Builds and runs Access-style SQL queries over the Areceber receivables table through OLE DB.
' Each query returns its rows as a DataTable, joined with client data from CLIFOR (once as seller
' V and once as client C) and with account data from CX_CONTA. Each query method fills a criteria
' array whose rows pair a SQL fragment with a placeholder or literal, and adds matching parameters
' to the shared Command in the same order. It then joins the filled rows into a WHERE clause.
' Every method calls Conectar before building the command, and in Finally it disposes the command
' and adapter and calls Desconectar.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL
''' <summary>
''' Instances keep one command, adapter and result table in fields; each public method configures
''' them, runs one query and releases the command and any adapter before returning.
''' </summary>
Public Class ObterRelacaoContasAReceberDao
    ''' <summary>
    ''' Holds the table built by the most recent query; the caller receives this same object
    ''' reference.
    ''' </summary>
    Dim Dt As DataTable
    ''' <summary>
    ''' Created once with the instance; methods add their parameters to it and dispose it in their
    ''' Finally blocks.
    ''' </summary>
    Dim Command As New OleDbCommand
    ''' <summary>
    ''' Stays Nothing until a method builds an adapter from Command; Finally blocks dispose it and
    ''' reset it to Nothing.
    ''' </summary>
    Dim da As OleDbDataAdapter = Nothing


    ''' <summary>
    ''' Returns the receivable with the given ID, plus seller name, account nature and name, client
    ''' phone, trade name, CPFCNPJ and atraso columns. An idConta of zero or less adds no filter, so
    ''' every receivable comes back ordered by ID.
    ''' </summary>
    Public Function ObterContaAReceber(ByVal idConta As Integer) As DataTable
        Try

            Dim sComando As String = ""
            With Command

                ' Conectar is called before connection is read, so the command is bound after
                ' connection setup; Desconectar in Finally runs on every exit path.
                Conectar()
                Command.Connection = connection

                .CommandType = CommandType.Text

                ' Two criteria rows, each holding a SQL fragment in column 0 and a placeholder in
                ' column 1. Only row 0 is ever filled; row 1 stays Nothing, which compares equal
                ' to "" in the loop below and is skipped.
                Dim V(1, 1) As Object
                Dim contador As Integer = 0
                Dim sCriterios As Object = ""
                V(0, 0) = "Areceber.ID = "
                If Val(idConta) > 0 Then
                    V(0, 1) = "@idConta"
                    .Parameters.Add("@idConta", OleDbType.Integer).Value = idConta
                Else
                    V(0, 1) = ""

                End If

                Dim i As Integer
                For i = 0 To 1
                    ' Rows with an empty or unset placeholder are skipped; each kept row appends
                    ' "fragment placeholder And ".
                    If V(i, 1) <> "" Then
                        contador += 1
                        sCriterios = sCriterios & V(i, 0) & V(i, 1) & " And "
                    End If
                Next
                If sCriterios.ToString <> "" Then
                    ' Strips the trailing " And " (five characters) left by the loop, so one
                    ' filled row gives "WHERE Areceber.ID = @idConta".
                    sCriterios = "WHERE " & Left(sCriterios, Len(sCriterios) - 5)
                End If
                Dim sOrderBy As String = ""


                sOrderBy = " AReceber.ID "

                ' Shows CGC when it is non-empty and CPF otherwise, exposed as the single column
                ' CPFCNPJ.
                Dim sCPFCNPJ As String = "+IIF(C.CGC<>'', C.CGC,  C.CPF) as CPFCNPJ"
                ' atraso counts days from DVenc to DDesc when DDesc holds a date different from
                ' the literal it is compared with, and from DVenc to the current moment otherwise;
                ' for example, DVenc three days before DDesc gives 3.
                Dim sAtraso = " , +IIF(isdate(Areceber.DDesc)=true,+IIF(datevalue(Areceber.DDesc) <>'01/01/1980',DateDiff('d',Areceber.DVenc,Areceber.DDesc),DateDiff('d',Areceber.DVenc,(now))),DateDiff('d',Areceber.DVenc,(now))) as atraso"
                ' Alias V resolves the seller from CVend and alias C the client from CCLifor. The
                ' LEFT JOINs keep receivables with no matching seller, account or client, leaving
                ' those columns null.
                sComando = "Select Areceber.*, Areceber.CConta as CCOnta,CX_CONTA.Natu,CX_CONTA.NCONTA,V.NClifor as NVend, Areceber.CClifor as CClifor,Areceber.NClifor as NClifor ,Areceber.TDoc as TDoc, C.FONE1,C.Fant, " & sCPFCNPJ & sAtraso & " FROM ((Areceber LEFT JOIN CLIFOR as V ON Areceber.CVend=V.CCLifor) LEFT JOIN CX_CONTA ON Areceber.CCONTA=CX_CONTA.CCOnta) LEFT JOIN CLIFOR as C ON Areceber.CCLifor=C.CCLifor   " & sCriterios & " order by " & sOrderBy & " asc"
                .CommandText = sComando
            End With
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable()
            da.Fill(Dt)
            Return Dt
        Catch ex As Exception
            ' Callers get a new Exception holding only the original message; the original
            ' exception type and stack trace are not passed on.
            Throw New Exception(ex.Message)
        Finally
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If
            ' The command is cancelled, disposed and cleared after every call, whether the query
            ' succeeded or failed.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Desconectar()
        End Try
    End Function

    ''' <summary>
    ''' Returns receivables filtered by any combination of the optional arguments; an empty string,
    ''' zero or Nothing adds no condition. Filters are combined with AND, and the conditions from
    ''' Bco/Origem2 and verBloqueados are appended separately after the WHERE criteria. Columns
    ''' match ObterContaAReceber, plus venda.origem from the sale whose Doc equals the receivable's
    ''' Origem1.
    ''' </summary>
    Public Function ObterRelacaoContasAReceber(Optional ByVal CCLifor As Integer = 0, Optional ByVal NClifor As String = "", Optional ByVal Doc As String = "", Optional dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing, Optional ByVal CConta As Integer = 0, Optional ByVal NConta As String = "", Optional ByVal TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional ByVal Bco As String = "S", Optional ByVal Origem2 As String = "S", Optional CPFCNPJ As String = "", Optional ByVal IE As String = "", Optional ByVal NNumero As String = "", Optional ByVal Saldo As Double = 0, Optional ByVal porOnde As String = "DVenc", Optional ByVal ID As Integer = 0, Optional ByVal ComRemessa As Boolean? = Nothing,
                               Optional ByVal CBanco As Integer = 0, Optional ByVal Exceto As String = "", Optional ByVal ContaAG As Boolean = False, Optional ByVal CContaAG As String = "", Optional ByVal Origem1 As String = "", Optional pegarLeft As Boolean = True, Optional sCCusto As Integer = 0, Optional nSecBoleto As Integer = 0, Optional CVend As Integer = 0, Optional aOrdem As Integer = 0, Optional verBloqueados As Boolean = True, Optional sooinicio As Boolean = False, Optional trazersuframa As Boolean? = Nothing, Optional precisamente As Boolean? = False) As DataTable
        Try

            Dim sComando As String = ""
            With Command

                Conectar()
                Command.Connection = connection

                .CommandType = CommandType.Text

                ' The array has 28 rows (indices 0 to 27), filled in index order so placeholders
                ' appear in the WHERE clause in the order their parameters are added. The OLE DB
                ' provider binds parameters by position, not by name, so adding a parameter out of
                ' this order would bind values to the wrong placeholders.
                Dim V(27, 1) As Object 'Critérios de validação
                Dim contador As Integer = 0
                Dim sCriterios As Object = ""
                V(0, 0) = "Areceber.NClifor Like "
                If NClifor.Trim <> "" Then
                    V(0, 1) = "@NClifor"
                    ' The % wildcards on both sides make this a contains match: "ana" matches any
                    ' client name containing ana.
                    .Parameters.Add("@NClifor", OleDbType.Char).Value = "%" & NClifor.Trim & "%"
                Else
                    V(0, 1) = ""
                End If
                Dim Exc As String = ""
                ' Origem2 is Null is required only when both Bco and Origem2 are empty; their
                ' defaults of "S" leave Exc empty.
                If Bco = "" And Origem2 = "" Then
                    Exc = " AND Origem2 is Null "
                End If

                ' With pegarLeft True, which is the default, only the first nine characters of Doc
                ' are compared.
                If pegarLeft = False Then
                    V(1, 0) = "Areceber.Doc Like "
                Else
                    V(1, 0) = "left([ARECEBER].[Doc],9) Like "
                End If
                If Doc.Trim <> "" Then
                    V(1, 1) = "@Doc"
                    ' When precisamente is True, or Nothing (the comparison then yields Nothing),
                    ' the trimmed Doc is bound with no wildcards. Otherwise sooinicio picks a
                    ' prefix match (Doc%) over a contains match (%Doc%).
                    If precisamente <> True Then
                        If sooinicio = False Then
                            .Parameters.Add("@Doc", OleDbType.Char).Value = "%" & Doc.Trim & "%"
                        Else
                            .Parameters.Add("@Doc", OleDbType.Char).Value = Doc.Trim & "%"
                        End If

                    Else
                        .Parameters.Add("@Doc", OleDbType.Char).Value = Doc.Trim()
                    End If

                Else
                    V(1, 1) = ""
                End If
                V(2, 0) = "Areceber.CCLifor= "
                If Val(CCLifor) > 0 Then
                    V(2, 1) = "@CCLifor"
                    .Parameters.Add("@CCLifor", OleDbType.Integer).Value = CCLifor
                Else
                    V(2, 1) = ""

                End If
                V(3, 0) = "NConta Like "
                If NConta.Trim <> "" Then
                    V(3, 1) = "@NConta"
                    .Parameters.Add("@NConta", OleDbType.Char).Value = "%" & NConta.Trim & "%"
                Else
                    V(3, 1) = ""

                End If
                V(4, 0) = "Areceber.TDoc Like "
                If TDoc.Trim <> "" Then
                    V(4, 1) = "@TDoc"
                    .Parameters.Add("@TDoc", OleDbType.Char).Value = "%" & TDoc.Trim & "%"
                Else
                    V(4, 1) = ""
                End If
                V(5, 0) = "Areceber.CConta= "
                If Val(CConta) > 0 Then
                    V(5, 1) = "@CConta"
                    .Parameters.Add("@CConta", OleDbType.Char).Value = CConta
                Else
                    V(5, 1) = ""

                End If

                V(6, 0) = "Valor= "
                If Val(Valor) > 0 Then
                    V(6, 1) = "@Valor"
                    .Parameters.Add("@Valor", OleDbType.Double).Value = Valor
                Else
                    V(6, 1) = ""
                End If

                ' The due-date filters are mutually exclusive and are checked in the order
                ' Vencidas, AVencer, VencemHoje, then the dInicio range. Only whether a flag is
                ' set matters, so passing False still applies its filter. Each branch clears the
                ' other rows from 7 to 10.
                If Vencidas IsNot Nothing Then
                    V(7, 1) = ""
                    V(9, 1) = ""
                    V(10, 1) = ""

                    Dim sVenctoa As String = ""
                    Dim dVenctoA As Date = FormatDateTime(Date.Now, vbShortDate)
                    V(8, 0) = " AReceber.DVenc < "
                    ' Dates are inlined as Access #MM/dd/yyyy# literals rather than parameters;
                    ' Vencidas keeps rows due before today.
                    sVenctoa = "#" & dVenctoA.ToString("MM/dd/yyyy") & "#"
                    V(8, 1) = sVenctoa
                Else
                    If AVencer IsNot Nothing Then
                        V(7, 1) = ""
                        V(8, 1) = ""
                        V(10, 1) = ""

                        Dim sVenctoa As String = ""
                        ' AVencer selects only rows due exactly tomorrow, not every future due
                        ' date.
                        Dim dVenctoA As Date = FormatDateTime(DateAdd("d", 1, Now()), vbShortDate)
                        V(9, 0) = " AReceber.DVenc = "
                        sVenctoa = "#" & dVenctoA.ToString("MM/dd/yyyy") & "#"
                        V(9, 1) = sVenctoa
                    Else
                        If VencemHoje IsNot Nothing Then
                            V(7, 1) = ""
                            V(8, 1) = ""
                            V(9, 1) = ""

                            Dim sVenctoa As String = ""
                            Dim dVenctoA As Date = FormatDateTime(Date.Now, vbShortDate)
                            ' VencemHoje keeps only rows whose due date equals today's date.
                            V(10, 0) = " AReceber.DVenc = "
                            sVenctoa = "#" & dVenctoA.ToString("MM/dd/yyyy") & "#"
                            V(10, 1) = sVenctoa
                        Else
                            V(8, 1) = ""
                            V(9, 1) = ""
                            V(10, 1) = ""
                            If dInicio Is Nothing Then
                                V(7, 1) = ""
                            Else
                                Dim sVencto As String = ""
                                ' dTFim.Value is read whenever dInicio is set, so callers must
                                ' pass both dates together; a missing dTFim raises an exception
                                ' here.
                                Dim dVencto As Date = FormatDateTime(dInicio.Value, vbShortDate)
                                Dim sVencto2 As String = ""
                                Dim dVencto2 As Date = FormatDateTime(dTFim.Value, vbShortDate)

                                ' porOnde is concatenated into the SQL as a column name, so any
                                ' value other than letters, digits and underscore falls back to
                                ' DVenc.
                                If porOnde Is Nothing OrElse Not Regex.IsMatch(porOnde, "^[A-Za-z0-9_]+$") Then
                                    porOnde = "DVenc"
                                End If
                                V(7, 0) = "Areceber." & porOnde & " Between "
                                If IsDate(dInicio) = True And IsDate(dTFim) Then
                                    sVencto = "#" & dVencto.ToString("MM/dd/yyyy") & "#"
                                    sVencto2 = "#" & dVencto2.ToString("MM/dd/yyyy") & "#"
                                    ' Produces "#start# and #end#" for the Between, which includes
                                    ' both end dates.
                                    V(7, 1) = sVencto & " and " & sVencto2
                                Else
                                    V(7, 1) = ""
                                End If
                            End If
                        End If
                    End If

                End If
                Dim sCPFCNPJ As String = ""
                If CPFCNPJ.Trim <> "" Then
                    ' The document number goes through PreparaStringNFe, then ZeroFill with width
                    ' 14 when the result is longer than 12 characters and width 11 otherwise. The
                    ' column searched is C.CGC when the final trimmed value has 14 characters, and
                    ' C.CPF otherwise.
                    CPFCNPJ = PreparaStringNFe(CPFCNPJ.ToString)
                    If CPFCNPJ.Length > 12 Then
                        CPFCNPJ = ZeroFill(CPFCNPJ, 14)
                    Else
                        CPFCNPJ = ZeroFill(CPFCNPJ, 11)
                    End If
                    If CPFCNPJ.Trim.Length = 14 Then
                        sCPFCNPJ = "C.CGC"
                    Else
                        sCPFCNPJ = "C.CPF"
                    End If
                End If

                V(11, 0) = sCPFCNPJ & " Like "
                If CPFCNPJ.Trim <> "" Then
                    ' The parameter name is built from the column name, giving "@C.CGC" or
                    ' "@C.CPF"; only its position in the parameter order affects binding.
                    V(11, 1) = "@" & sCPFCNPJ
                    .Parameters.Add("@" & sCPFCNPJ, OleDbType.Char).Value = "%" & CPFCNPJ.Trim & "%"
                Else
                    V(11, 1) = ""
                End If
                V(12, 0) = "C.IE Like "
                If IE.Trim <> "" Then
                    V(12, 1) = "@IE"
                    .Parameters.Add("@IE", OleDbType.Char).Value = "%" & IE.Trim & "%"
                Else
                    V(12, 1) = ""
                End If

                V(13, 0) = "Saldo = "
                ' Saldo, like Valor, filters only on positive values; zero or a negative value
                ' means no filter.
                If Saldo > 0 Then
                    V(13, 1) = "@Saldo"
                    .Parameters.Add("@Saldo", OleDbType.Double).Value = Saldo
                Else
                    V(13, 1) = ""
                End If

                V(14, 0) = "Origem2 lIKE "
                ' NNumero is searched in Origem2 as a contains match.
                If NNumero.Trim <> "" Then
                    V(14, 1) = "@NNumero"
                    .Parameters.Add("@NNumero", OleDbType.Char).Value = "%" & NNumero.Trim & "%"
                Else
                    V(14, 1) = ""

                End If

                V(15, 0) = "Areceber.ID = "
                If Val(ID) > 0 Then
                    V(15, 1) = "@ID"
                    .Parameters.Add("@ID", OleDbType.Integer).Value = ID
                Else
                    V(15, 1) = ""

                End If
                If ComRemessa IsNot Nothing Then
                    Dim sComRemessa As String = ""

                    ' CF is compared with "S" for True and "N" for False.
                    If ComRemessa = True Then
                        sComRemessa = "S"
                    Else
                        sComRemessa = "N"
                    End If

                    V(16, 0) = "CF="
                    V(16, 1) = "@TemRemessa"
                    .Parameters.Add("@TemRemessa", OleDbType.Char).Value = sComRemessa.Trim
                Else
                    V(16, 1) = ""

                End If

                V(17, 0) = "COutro= "
                ' CBanco filters on the COutro column.
                If Val(CBanco) > 0 Then
                    V(17, 1) = "@Cbanco"
                    .Parameters.Add("@Cbanco", OleDbType.Char).Value = CBanco

                Else
                    V(17, 1) = ""
                End If
                V(18, 0) = "Areceber.NClifor Not Like "
                ' Exceto removes rows whose client name contains the given text.
                If Exceto.Trim <> "" Then
                    V(18, 1) = "@NClifor"
                    .Parameters.Add("@NClifor", OleDbType.Char).Value = "%" & Exceto.Trim & "%"
                Else
                    V(18, 1) = ""
                End If

                ' The account-class filter applies only when ContaAG is True and neither CConta
                ' nor NConta is given. CContaAG is split by length: 1 character gives Class1, 3
                ' adds a two-character Class2, and 5 adds a two-character Class3, so "12345"
                ' yields "1", "23" and "45". Any other length adds no class filter.
                If ContaAG = True Then
                    Dim iZero As Integer = 0
                    If CConta = 0 And NConta.Trim = "" Then
                        If CContaAG.Trim <> "" Then
                            iZero = CContaAG.Trim.Length
                            Select Case iZero
                                Case 1
                                    Dim sClass1 As String = CContaAG.Trim
                                    V(19, 0) = "CX_CONTA.CLASS1="
                                    V(19, 1) = "@sClass1"
                                    .Parameters.Add("@sClass1", OleDbType.Char).Value = sClass1.Trim
                                Case 3
                                    Dim sClass1 As String = Left(CContaAG.Trim, 1)
                                    Dim sClass2 As String = CContaAG.Trim.Substring(1, 2)
                                    Dim sClass1s As String = "Class1"
                                    Dim sClass2s As String = "Class2"

                                    V(19, 0) = "CX_CONTA.CLASS1="
                                    V(19, 1) = "@sClass1"
                                    .Parameters.Add("@sClass2", OleDbType.Char).Value = sClass1.Trim

                                    V(20, 0) = "CX_CONTA.CLASS2="
                                    V(20, 1) = "@sClass2"
                                    .Parameters.Add("@sClass2", OleDbType.Char).Value = sClass2.Trim

                                Case 5
                                    Dim sClass1 As String = Left(CContaAG.Trim, 1)
                                    Dim sClass2 As String = CContaAG.Trim.Substring(1, 2)
                                    Dim sClass3 As String = CContaAG.Trim.Substring(3, 2)
                                    Dim sClass1s As String = "Class1"
                                    Dim sClass2s As String = "Class2"
                                    Dim sClass3s As String = "Class3"

                                    V(19, 0) = "CX_CONTA.CLASS1="
                                    V(19, 1) = "@sClass1"
                                    .Parameters.Add("@sClass2", OleDbType.Char).Value = sClass1.Trim

                                    V(20, 0) = "CX_CONTA.CLASS2="
                                    V(20, 1) = "@sClass2"
                                    .Parameters.Add("@sClass2", OleDbType.Char).Value = sClass2.Trim

                                    V(21, 0) = "CX_CONTA.CLASS3="
                                    V(21, 1) = "@sClass3"
                                    .Parameters.Add("@sClass3", OleDbType.Char).Value = sClass3.Trim
                            End Select
                        End If
                    Else
                        V(19, 1) = ""
                        V(20, 1) = ""
                        V(21, 1) = ""
                    End If

                Else
                    V(19, 1) = ""
                    V(20, 1) = ""
                    V(21, 1) = ""
                End If
                V(22, 0) = "Areceber.Origem1 Like "
                If Origem1.Trim <> "" Then
                    V(22, 1) = "@Origem1"
                    .Parameters.Add("@Origem1", OleDbType.Char).Value = "%" & Origem1.Trim & "%"
                Else
                    V(22, 1) = ""
                End If

                V(23, 0) = "Areceber.CCusto = "
                ' sCCusto is compared with Areceber.CCusto.
                If Val(sCCusto) > 0 Then
                    V(23, 1) = "@CCusto"
                    .Parameters.Add("@CCusto", OleDbType.Integer).Value = sCCusto
                Else
                    V(23, 1) = ""
                End If
                V(24, 0) = "Areceber.Bco = "
                ' nSecBoleto is matched against Areceber.Bco; this is separate from the Bco
                ' argument, which only affects the Origem2 condition.
                If Val(nSecBoleto) > 0 Then
                    V(24, 1) = "@nSecBoleto"
                    .Parameters.Add("@nSecBoleto", OleDbType.Integer).Value = nSecBoleto
                Else
                    V(24, 1) = ""
                End If

                V(25, 0) = "Areceber.CVend= "
                If Val(CVend) > 0 Then
                    V(25, 1) = "@CVend"
                    .Parameters.Add("@CVend", OleDbType.Integer).Value = CVend
                Else
                    V(25, 1) = ""

                End If
                ' Only presence matters: any non-Nothing trazersuframa keeps rows whose client
                ' Suframa differs from '9', which is inlined as a literal.
                If trazersuframa IsNot Nothing Then
                    V(26, 0) = "C.Suframa <>  "
                    V(26, 1) = "'9'"
                Else
                    V(26, 1) = ""
                End If
                ' When verBloqueados is False, rows whose client has NHabil or Lock set are
                ' removed. These conditions go into Exc, which starts with "and", not into the
                ' criteria array.
                If verBloqueados = False Then
                    If Exc.Trim = "" Then
                        Exc = " and C.NHabil = false and C.[Lock] = false "
                    Else
                        Exc &= "  and C.NHabil = false and C.[Lock] = false  "
                    End If
                End If
                Dim i As Integer
                ' Unset rows hold Nothing, which compares equal to "", so unused rows and rows
                ' never assigned, such as 27, are skipped.
                For i = 0 To 27
                    If V(i, 1) <> "" Then
                        contador += 1
                        sCriterios = sCriterios & V(i, 0) & V(i, 1) & " And "
                    End If
                Next
                If sCriterios.ToString <> "" Then
                    ' For example, passing NClifor and CCLifor gives "WHERE Areceber.NClifor Like
                    ' @NClifor And Areceber.CCLifor= @CCLifor".
                    sCriterios = "WHERE " & Left(sCriterios, Len(sCriterios) - 5)
                End If
                Dim sOrderBy As String = ""
                ' aOrdem maps 0 DVenc, 1 DEmis, 2 DMov, 3 NClifor, 4 CVend, 5 Valor, 7 account
                ' name and 8 ID; any other value orders by DVenc. Ordering is always ascending.
                Select Case aOrdem
                    Case 0
                        sOrderBy = " AReceber.DVenc "
                    Case 1
                        sOrderBy = " AReceber.DEmis "
                    Case 2
                        sOrderBy = " AReceber.DMov "
                    Case 3
                        sOrderBy = " AReceber.NClifor "
                    Case 4
                        sOrderBy = " AReceber.CVend "
                    Case 5
                        sOrderBy = " AReceber.Valor "
                    Case 7
                        sOrderBy = " CX_CONTA.NCOnta "
                    Case 8
                        sOrderBy = " AReceber.ID "
                    Case Else
                        sOrderBy = " AReceber.DVenc "

                End Select
                Dim sCPFCNPJ1 As String = "+IIF(C.CGC<>'', C.CGC,  C.CPF) as CPFCNPJ"
                Dim sAtraso = " , +IIF(isdate(Areceber.DDesc)=true,+IIF(datevalue(Areceber.DDesc) <>'01/01/1980',DateDiff('d',Areceber.DVenc,Areceber.DDesc),DateDiff('d',Areceber.DVenc,(now))),DateDiff('d',Areceber.DVenc,(now))) as atraso"
                ' When no criteria were built, the first "and" in Exc (with its leading spaces) is
                ' replaced by " where", so " AND Origem2 is Null " becomes " where Origem2 is Null
                ' ". Otherwise Exc is appended as is and continues the WHERE clause. The join to
                ' VENDA repeats a receivable when several sales share its Origem1.
                sComando = "Select venda.origem, Areceber.*, Areceber.CConta as CCOnta,CX_CONTA.Natu,CX_CONTA.NCONTA,V.NClifor as NVend, Areceber.CClifor as CClifor,Areceber.NClifor as NClifor ,Areceber.TDoc as TDoc, C.FONE1,C.Fant, " & sCPFCNPJ1 & sAtraso & " FROM (((Areceber LEFT JOIN CLIFOR as V ON Areceber.CVend=V.CCLifor) LEFT JOIN CX_CONTA ON Areceber.CCONTA=CX_CONTA.CCOnta) LEFT JOIN CLIFOR as C ON Areceber.CCLifor=C.CCLifor)  LEFT JOIN VENDA ON Areceber.Origem1 = VENDA.Doc   " & sCriterios & IIf(sCriterios.ToString.Trim = "", New Regex("\s*and\b", RegexOptions.IgnoreCase).Replace(Exc.ToString, " where", 1), Exc) & " order by " & sOrderBy & " asc"
                .CommandText = sComando
            End With
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable()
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
    ''' Runs the same query and returns the same columns as ObterContaAReceber, but reads through an
    ''' OleDbDataReader and DataTable.Load instead of an adapter, with the table wrapped in the
    ''' returned Task.
    ''' </summary>
    Async Function ObterContaAReceberAssinc(ByVal idConta As Integer) As Task(Of DataTable)
        Try
            Dim sComando As String = ""
            With Command

                Conectar()
                Command.Connection = connection

                .CommandType = CommandType.Text

                Dim V(1, 1) As Object
                Dim contador As Integer = 0
                Dim sCriterios As Object = ""
                V(0, 0) = "Areceber.ID = "
                If Val(idConta) > 0 Then
                    V(0, 1) = "@idConta"
                    .Parameters.Add("@idConta", OleDbType.Integer).Value = idConta
                Else
                    V(0, 1) = ""

                End If

                Dim i As Integer
                For i = 0 To 1
                    If V(i, 1) <> "" Then
                        contador += 1
                        sCriterios = sCriterios & V(i, 0) & V(i, 1) & " And "
                    End If
                Next
                If sCriterios.ToString <> "" Then
                    sCriterios = "WHERE " & Left(sCriterios, Len(sCriterios) - 5)
                End If
                Dim sOrderBy As String = ""


                sOrderBy = " AReceber.ID "

                Dim sCPFCNPJ As String = "+IIF(C.CGC<>'', C.CGC,  C.CPF) as CPFCNPJ"
                Dim sAtraso = " , +IIF(isdate(Areceber.DDesc)=true,+IIF(datevalue(Areceber.DDesc) <>'01/01/1980',DateDiff('d',Areceber.DVenc,Areceber.DDesc),DateDiff('d',Areceber.DVenc,(now))),DateDiff('d',Areceber.DVenc,(now))) as atraso"
                sComando = "Select Areceber.*, Areceber.CConta as CCOnta,CX_CONTA.Natu,CX_CONTA.NCONTA,V.NClifor as NVend, Areceber.CClifor as CClifor,Areceber.NClifor as NClifor ,Areceber.TDoc as TDoc, C.FONE1,C.Fant, " & sCPFCNPJ & sAtraso & " FROM ((Areceber LEFT JOIN CLIFOR as V ON Areceber.CVend=V.CCLifor) LEFT JOIN CX_CONTA ON Areceber.CCONTA=CX_CONTA.CCOnta) LEFT JOIN CLIFOR as C ON Areceber.CCLifor=C.CCLifor   " & sCriterios & " order by " & sOrderBy & " asc"
                .CommandText = sComando
            End With
            ' The reader is closed once Load has copied its rows; da is not used by this method.
            Dim Dr As OleDbDataReader = Command.ExecuteReader()
            Dt = New DataTable()
            Dt.Load(Dr)
            Dr.Close()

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
