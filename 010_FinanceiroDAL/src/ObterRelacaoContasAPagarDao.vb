''' <summary>
''' Lists payable titles (APAGAR) with the filters of the receivable list, whose first 28
''' parameters it shares. Every argument left at its default adds no filter, except that Bco and
''' Origem2 both empty keep only titles with no Origem2, as in the receivable list. APAGAR has no
''' remittance flag, so ComRemessa adds nothing here.
''' </summary>
Public Class ObterRelacaoContasAPagarDao

    Public Function ObterRelacaoContasAPagar(Optional ByVal CCLifor As Integer = 0, Optional ByVal NClifor As String = "", Optional ByVal Doc As String = "", Optional dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing, Optional ByVal CConta As Integer = 0, Optional ByVal NConta As String = "", Optional ByVal TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional ByVal Bco As String = "S", Optional ByVal Origem2 As String = "S", Optional CPFCNPJ As String = "", Optional ByVal IE As String = "", Optional ByVal NNumero As String = "", Optional ByVal Saldo As Double = 0, Optional ByVal porOnde As String = "DVenc", Optional ByVal ID As Integer = 0, Optional ByVal ComRemessa As Boolean? = Nothing,
                               Optional ByVal CBanco As Integer = 0, Optional ByVal Exceto As String = "", Optional ByVal ContaAG As Boolean = False, Optional ByVal CContaAG As String = "", Optional ByVal Origem1 As String = "", Optional pegarLeft As Boolean = True, Optional sCCusto As Integer = 0, Optional sooinicio As Boolean = False) As DataTable

        Return Listar(Function(f)
                          FiltrosDeTitulos(f, "Apagar", CCLifor, NClifor, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, dInicio, dTFim, porOnde, Valor, CPFCNPJ, IE, NNumero, ID, Exceto, sCCusto)
                          ' With pegarLeft only the first 9 characters of Doc are compared;
                          ' sooinicio makes it a prefix match instead of "contains".
                          If Doc.Trim <> "" Then f.Add(If(pegarLeft, "left(Apagar.Doc,9)", "Apagar.Doc") & " Like ?", If(sooinicio, "", "%") & Doc.Trim & "%")
                          If Saldo > 0 Then f.Add("Apagar.Saldo = ?", Saldo)
                          f.Igual("Apagar.COutro", CBanco)
                          f.GrupoDeContas(ContaAG, CContaAG, CConta, NConta)
                          f.Contem("Apagar.Origem1", Origem1)
                          If Bco = "" And Origem2 = "" Then f.Add("Apagar.Origem2 is Null")
                          Return "Select Apagar.*, Apagar.CConta as CCOnta,CX_CONTA.Natu,CX_CONTA.NCONTA,V.NClifor as NVend, Apagar.CClifor as CClifor,Apagar.NClifor as NClifor ,Apagar.TDoc as TDoc, C.FONE1,C.Fant, " &
                                 "+IIF(C.CGC<>'', C.CGC,  C.CPF) as CPFCNPJ, " &
                                 "+IIF(isdate(Apagar.DDesc)=true,+IIF(datevalue(Apagar.DDesc) <>'01/01/1980',DateDiff('d',Apagar.DVenc,Apagar.DDesc),DateDiff('d',Apagar.DVenc,(now))),DateDiff('d',Apagar.DVenc,(now))) as atraso" &
                                 " FROM ((Apagar LEFT JOIN CLIFOR as V ON Apagar.CVend=V.CCLifor) LEFT JOIN CX_CONTA ON Apagar.CCONTA=CX_CONTA.CCOnta) LEFT JOIN CLIFOR as C ON Apagar.CCLifor=C.CCLifor " &
                                 f.Where() & " order by Apagar.DVenc, Apagar.ID asc"
                      End Function)
    End Function

End Class
