' Lists cash movements by one of two paths, chosen by the arguments. When a nature code and a
' positive cost centre are both given, it builds its own SQL query and runs it through
' GENERIC.BLL.ConsultaGenericaBo. That query joins the paid or received tables to filter on their
' CCusto column. Every other call goes to ObterRelacaoCX_CaixaDao with all arguments. Both paths
' fill dadosResultado and share the Nothing check. Any failure reaches callers as
' ObterClientesVencidosExceptions.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL
Imports System.Linq

Public Class ObterRelacaoCX_CaixaBo

    Private _ObterRelacaoCX_Caixa As ObterRelacaoCX_CaixaDao
    Dim dadosResultado As New DataTable

    Public Function ObterRelacaoCX_Caixa(Optional origem1 As String = "", Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional CConta As Integer = 0, Optional NConta As String = "", Optional Natu As String = "", Optional Valor As Double = 0, Optional CClifor As Integer = 0, Optional NClifor As String = "", Optional OBS As String = "", Optional ID As Integer = 0, Optional Status As String = "", Optional CCx As Integer = 0, Optional CDestino As Integer = 0, Optional Forma As String = "", Optional CUsuario As Integer = 0, Optional diferenteAbertura As Boolean = False, Optional diferenteEncerramento As Boolean = False, Optional _Tipo As String = "", Optional _CaixaAberto As Boolean? = Nothing, Optional TUDOMESMO As Boolean = False, Optional _Banco As VariantType? = Nothing, Optional _cheque As Boolean? = Nothing, Optional porOnde As String = "DEmis", Optional _VENDA As String = "", Optional _hmovas As String = "", Optional apenasaCONCILIAR As Boolean? = Nothing, Optional refinar As Boolean = True, Optional CCusto As Integer = 0) As DataTable


        Try
            _ObterRelacaoCX_Caixa = New ObterRelacaoCX_CaixaDao

            ' Only this branch filters on the pay or receive side's cost centre. If Natu is blank
            ' or CCusto is 0, all 30 arguments, CCusto included, go to the DAO unchanged.
            If Not Natu.Trim = "" AndAlso CCusto > 0 Then
                ' porOnde is pasted into the SQL as a column name, so every character except
                ' letters, digits and underscore is removed. For example, "DEmis; x" becomes
                ' "DEmisx", and Nothing gives an empty name.
                Dim colunaData As String = New String(If(porOnde, "").Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c).ToArray())
                Dim where As String = "CX_CAIXA." & colunaData & " Between "
                Dim strindoInic As String = ""
                ' FormatDateTime gives a short-date string, which is turned back into a Date at
                ' the day. A missing date becomes Date.MinValue here, but the range text is used
                ' only when both dates have values.
                Dim inic As Date = FormatDateTime(dtInicio.GetValueOrDefault(), DateFormat.ShortDate)
                Dim strfim As String = ""
                Dim fimm As Date = FormatDateTime(dtFim.GetValueOrDefault(), DateFormat.ShortDate)
                ' The dates are wrapped in # and written month first, so day 5 of month 3 appears
                ' as 03/05 inside the literal.
                strindoInic = "#" & inic.ToString("MM/dd/yyyy") & "#"
                strfim = "#" & fimm.ToString("MM/dd/yyyy") & "#"
                where &= strindoInic & " and " & strfim

                Dim ofc As New GENERIC.BLL.ConsultaGenericaBo

                ' If Natu is "D", the query joins CX_PAGAS and filters CX_PAGAS.CCusto; any other
                ' value joins CX_RECEBIDAS instead. CLIFOR is joined twice, as CLI and FUN, on the
                ' same CCLIFOR. No joined pay or receive columns are selected, so DISTINCT
                ' collapses the identical rows that several matching DOC rows would repeat. Natu
                ' has its single quotes doubled before it is quoted, and the integer CCusto goes
                ' in as digits. Rows are ordered by Dmov, then id.
                dadosResultado = ofc.ConsultaGenerica("Select DISTINCT CX_CAIXA.*,CLI.NCLIFOR,FUN.FANT FROM  (((CX_CAIXA LEFT JOIN CX_CONTA ON CX_CAIXA.CCONTA=CX_CONTA.CCONTA) " &
                                             " LEFT JOIN CLIFOR as CLI ON CX_CAIXA.CCLIFOR=CLI.CCLIFOR )  LEFT JOIN CLIFOR as FUN ON CX_CAIXA.CCLIFOR=FUN.CCLIFOR )" &
                                             IIf(Natu.Trim = "D", " LEFT JOIN CX_PAGAS ON CX_CAIXA.DOC=CX_PAGAS.DOC", " LEFT JOIN CX_RECEBIDAS ON CX_CAIXA.DOC=CX_RECEBIDAS.DOC") &
                                             " where CX_CAIXA.Natu = '" & Natu.Trim.Replace("'", "''") & "' and " & IIf(Natu.Trim = "D", " CX_PAGAS.CCusto =" & CCusto, " CX_RECEBIDAS.CCusto =" & CCusto) &
                                             IIf(dtInicio.HasValue AndAlso dtFim.HasValue, " and " & where, "") & " order by CX_CAIXA.Dmov, CX_CAIXA.id")

            Else
                dadosResultado = _ObterRelacaoCX_Caixa.ObterRelacaoCX_Caixa(origem1, Doc, dtInicio, dtFim, CConta, NConta, Natu, Valor, CClifor, NClifor, OBS, ID, Status, CCx, CDestino, Forma, CUsuario, diferenteAbertura, diferenteEncerramento, _Tipo, _CaixaAberto, TUDOMESMO, _Banco, _cheque, porOnde, _VENDA, _hmovas, apenasaCONCILIAR, refinar, CCusto)
            End If


            ' Both branches reach this check. A Nothing table throws
            ' ObterRelacaoCX_BancoExceptions, which the Catch below swaps for
            ' ObterClientesVencidosExceptions with the same message.
            If dadosResultado Is Nothing Then
                Throw New ObterRelacaoCX_BancoExceptions()
            End If

            Return dadosResultado

        Catch ex As Exception
            Throw New ObterClientesVencidosExceptions(ex.Message)

        Finally
            _ObterRelacaoCX_Caixa = Nothing
        End Try

    End Function

End Class
