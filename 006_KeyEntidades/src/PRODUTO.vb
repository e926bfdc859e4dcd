''' <summary>
''' Holds one product record as plain auto-implemented properties, with no behavior, validation or
''' calculation of its own, so any relation between its values is kept by the code that fills and
''' reads it. The Integer, Double, Date and Boolean properties are Nullable, so Nothing marks a
''' value that was never set, as distinct from zero or False. The String properties start as an
''' empty string instead, so on a new instance they can be read without a null check, although a
''' caller can still assign Nothing to them later.
''' </summary>
Public Class PRODUTO
    Public Property CGru As Integer?
    Public Property CSub As Integer?
    Public Property CSec As Integer?
    Public Property Tipo As String = ""
    Public Property CProd As Integer?
    Public Property CprodForn As String = ""
    Public Property NProd As String = ""
    Public Property Un As String = ""
    Public Property Ref As String = ""
    Public Property Original As String = ""
    Public Property Marca As String = ""
    Public Property Fisico As Double?
    Public Property Fiscal As Double?
    Public Property FisicoP As Double?
    Public Property FiscalP As Double?
    Public Property Reserva As Double?
    Public Property Fabrica As Double?
    Public Property ADescC As Double?
    Public Property AICMSC As Double?
    Public Property AFrete As Double?
    Public Property AIPI As Double?
    Public Property AOutro As Double?
    Public Property FabIPI As Double?
    Public Property CMC As Double?
    Public Property AICMSD As Double?
    Public Property CMV As Double?
    Public Property ALucro As Double?
    Public Property Venda As Double?
    Public Property VVista As Double?
    Public Property VMinimo As Double?
    Public Property ADescV As Double?
    Public Property QMaximo As Double?
    Public Property QMinimo As Double?
    Public Property QEmb As Double?
    Public Property Local As String = ""
    Public Property AComis As Double?
    Public Property AISS As Double?
    Public Property ASTrib As Double?
    Public Property ClFisc As String = ""
    Public Property Obs As String = ""
    Public Property CBarra As String = ""
    Public Property Bitola As String = ""
    Public Property DVenc As Date?
    Public Property Comp As String = ""
    Public Property Larg As String = ""
    Public Property Espe As String = ""
    Public Property MPreco As Boolean?
    Public Property NEstoque As Boolean?
    Public Property NHabil As Boolean?
    Public Property MCF As Boolean?
    Public Property APromo As Double?
    Public Property Promo As Boolean?
    Public Property VPromo As Double?
    Public Property DPromo As Date?
    Public Property DCad As Date?
    Public Property DUReaj As Date?
    Public Property DUCom As Date?
    Public Property DUVen As Date?
    Public Property AEspec As Boolean?
    Public Property UFabrica As Double?
    Public Property UADesc As Double?
    Public Property UAFrete As Double?
    Public Property UAIPI As Double?
    Public Property UFabIPI As Double?
    Public Property UCMC As Double?
    Public Property UCMV As Double?
    Public Property UALucro As Double?
    Public Property UVVista As Double?
    Public Property UVenda As Double?
    Public Property UMED As Integer?
    Public Property CPerc As Boolean?
    Public Property CCliFor As Integer?
    Public Property Lote As Boolean?
    Public Property CST As String = ""
    Public Property UNC As String = ""
    Public Property FabFisc As Double?
    Public Property Depos As Double?
    Public Property Consig As Double?
    Public Property Empres As Double?
    Public Property RETVD As String = ""
    Public Property RetVN As Double?
    Public Property AVenda As Double?
    Public Property AVVista As Double?
    Public Property AVMinimo As Double?
    Public Property AVPromo As Double?
    Public Property Lock As Boolean?
    Public Property Grade As Boolean?
    Public Property ART As Double?
    Public Property AICMSDST As Double?
    Public Property AST As Double?
    Public Property AComisAP As Double?
    Public Property AComisAV As Double?
    Public Property AFx As Double?
    Public Property AIF As Double?
    Public Property NMo As Boolean?
    Public Property Indea As Boolean?
    Public Property Serie As Boolean?
    Public Property Fator As Boolean?
    Public Property TEmb As String = ""
    Public Property T As String = ""
    Public Property Foto As String = ""
    Public Property Desab As Boolean?
    Public Property NCM As String = ""
    Public Property Implem As Integer?
    Public Property peca As Integer?
    Public Property imobil As Integer?
    Public Property Insumo As Boolean?
    Public Property CSTFE As String = ""
    Public Property CSTPIS As String = ""
    Public Property CSTCOFINS As String = ""
    Public Property CSTIPI As String = ""
    Public Property ALIQ_ICMS_EXT As Double?
    Public Property ALIQ_ICMS_IPI As Double?
    Public Property BCICMS_INT As Double?
    Public Property BCICMS_EXT As Double?
    Public Property ORIG_MERC As Integer?

End Class
