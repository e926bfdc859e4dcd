''' <summary>
''' Lists paid titles (CX_PAGAS) with the filters of the payable list. tipoBCO keeps payments made
''' through a bank (True) or not (False); _Removejuro leaves out payments that carried interest
''' (True) or keeps only those (False); naOrdem names the column the rows are ordered by.
''' CX_PAGAS has no remittance flag, so ComRemessa adds nothing here.
''' </summary>
Public Class ObterrelacaoContasPagasDao

    Public Function ObterrelacaoContasPagas(Optional ByVal CCLifor As Integer = 0, Optional ByVal NClifor As String = "", Optional ByVal Doc As String = "", Optional dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing, Optional ByVal CConta As Integer = 0, Optional ByVal NConta As String = "", Optional ByVal TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional ByVal Bco As String = "S", Optional ByVal Origem2 As String = "S", Optional CPFCNPJ As String = "", Optional ByVal IE As String = "", Optional ByVal NNumero As String = "", Optional ByVal Saldo As Double = 0, Optional ByVal porOnde As String = "DVenc", Optional ByVal ID As Integer = 0, Optional ByVal ComRemessa As Boolean? = Nothing,
                               Optional ByVal CBanco As Integer = 0, Optional ByVal Exceto As String = "", Optional tipoBCO As Boolean? = Nothing, Optional _Removejuro As Boolean? = Nothing, Optional ByVal ContaAG As Boolean = False, Optional ByVal CContaAG As String = "", Optional CCusto As Integer = 0, Optional naOrdem As String = "Dmov") As DataTable

        Return ListarBaixas("CX_PAGAS", "CBco", "Pago", CCLifor, NClifor, Doc, dInicio, dTFim, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, Valor, Bco, Origem2, CPFCNPJ, IE, NNumero, Saldo, porOnde, ID, CBanco, Exceto, tipoBCO, _Removejuro, ContaAG, CContaAG, CCusto, "", naOrdem)
    End Function

End Class

''' <summary>
''' Lists received titles (CX_RECEBIDAS) with the filters of the paid list; the bank is kept in
''' COutro here, ComRemessa matches CF, and Origem1 filters the origin; ordered by DMov.
''' </summary>
Public Class ObterrelacaoContasRecebidasDao

    Public Function ObterrelacaoContasRecebidas(Optional ByVal CCLifor As Integer = 0, Optional ByVal NClifor As String = "", Optional ByVal Doc As String = "", Optional dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing, Optional ByVal CConta As Integer = 0, Optional ByVal NConta As String = "", Optional ByVal TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional ByVal Bco As String = "S", Optional ByVal Origem2 As String = "S", Optional CPFCNPJ As String = "", Optional ByVal IE As String = "", Optional ByVal NNumero As String = "", Optional ByVal Saldo As Double = 0, Optional ByVal porOnde As String = "DVenc", Optional ByVal ID As Integer = 0, Optional ByVal ComRemessa As Boolean? = Nothing,
                               Optional ByVal CBanco As Integer = 0, Optional ByVal Exceto As String = "", Optional tipoBCO As Boolean? = Nothing, Optional _Removejuro As Boolean? = Nothing, Optional ByVal ContaAG As Boolean = False, Optional ByVal CContaAG As String = "", Optional CCusto As Integer = 0, Optional Origem1 As String = "") As DataTable

        Return ListarBaixas("CX_RECEBIDAS", "COutro", "Recebido", CCLifor, NClifor, Doc, dInicio, dTFim, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, Valor, Bco, Origem2, CPFCNPJ, IE, NNumero, Saldo, porOnde, ID, CBanco, Exceto, tipoBCO, _Removejuro, ContaAG, CContaAG, CCusto, Origem1, "DMov", ComRemessa)
    End Function

End Class

Friend Module ListaDeBaixas
    ''' <summary>
    ''' The paid and received lists: table t, its bank column and its settled amount (Saldo
    ''' matches that amount).
    ''' </summary>
    Function ListarBaixas(t As String, colBanco As String, colBaixa As String, CCLifor As Integer, NClifor As String, Doc As String, dInicio As Date?, dTFim As Date?, CConta As Integer, NConta As String, TDoc As String,
                          Vencidas As Boolean?, AVencer As Boolean?, VencemHoje As Boolean?, Valor As Double, Bco As String, Origem2 As String, CPFCNPJ As String, IE As String, NNumero As String, Saldo As Double,
                          porOnde As String, ID As Integer, CBanco As Integer, Exceto As String, tipoBCO As Boolean?, _Removejuro As Boolean?, ContaAG As Boolean, CContaAG As String, CCusto As Integer,
                          Origem1 As String, naOrdem As String, Optional ComRemessa As Boolean? = Nothing) As DataTable
        Return Listar(Function(f)
                          FiltrosDeTitulos(f, t, CCLifor, NClifor, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, dInicio, dTFim, porOnde, Valor, CPFCNPJ, IE, NNumero, ID, Exceto, CCusto)
                          f.Contem(t & ".Doc", Doc)
                          If Saldo > 0 Then f.Add(t & "." & colBaixa & " = ?", Saldo)
                          If ComRemessa IsNot Nothing Then f.Add(t & ".CF = ?", If(ComRemessa.Value, "S", "N"))
                          f.Igual(t & "." & colBanco, CBanco)
                          f.SimNao(tipoBCO, t & "." & colBanco & " > 0", "(" & t & "." & colBanco & " Is Null Or " & t & "." & colBanco & " = 0)")
                          f.SimNao(_Removejuro, "(" & t & ".Juro Is Null Or " & t & ".Juro = 0)", t & ".Juro > 0")
                          f.GrupoDeContas(ContaAG, CContaAG, CConta, NConta)
                          f.Contem(t & ".Origem1", Origem1)
                          If Bco = "" And Origem2 = "" Then f.Add(t & ".Origem2 is Null")
                          Return "Select " & t & ".*, CX_CONTA.Natu, CX_CONTA.NCONTA, C.FONE1, C.Fant, +IIF(C.CGC<>'', C.CGC,  C.CPF) as CPFCNPJ" &
                                 " FROM (" & t & " LEFT JOIN CX_CONTA ON " & t & ".CConta=CX_CONTA.CConta) LEFT JOIN CLIFOR as C ON " & t & ".CCLifor=C.CCLifor " &
                                 f.Where() & " order by " & t & "." & Filtros.Coluna(naOrdem, "DMov") & ", " & t & ".ID"
                      End Function)
    End Function
End Module
