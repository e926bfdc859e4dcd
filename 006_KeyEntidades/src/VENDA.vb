' Holds the data for one VENDA record as a mutable object with public auto-properties and no
' behaviour of its own, so any caller can read and set every value directly. The constructor gives
' each non-date property a known starting value before a caller fills it in. Strings start empty,
' numbers start at zero and flags start False. Only the three nullable Date properties start out
' with no value.
Option Infer On
Option Strict On

Public Class VENDA
    ''' <summary>
    ''' Every String is set to "" rather than left as Nothing, so callers can concatenate or compare
    ''' a new instance's text without a null check. Each Int32 and Double is set to zero and each
    ''' Boolean to False. DEmis, DConv and HEmis are not set here and stay Nothing.
    ''' </summary>
    Public Sub New()
        Me.ID = 0
        Me.Doc = ""
        Me.CCliFor = 0
        Me.NCliFor = ""
        Me.CLocal = 0
        Me.CVend = 0
        Me.CCoi = 0
        Me.CCusto = 0
        Me.CTrans = 0
        Me.CDiv = 0
        Me.CCult = 0
        Me.CIndic = 0
        ' The Double properties start at 0.0. They have no range checks, so negative or fractional
        ' values are stored as given.
        Me.Bruto = 0.0
        Me.SubTot = 0.0
        Me.Acresc = 0.0
        Me.iDesc = 0.0
        Me.Desc = 0.0
        Me.Entrada = 0.0
        Me.VDoc = 0.0
        Me.CDoc = 0.0
        Me.Obs = ""
        Me.TRcbto = ""
        Me.Cheque = False
        Me.Cartao = False
        Me.NParc = 0
        Me.BICMS = 0.0
        Me.VICMS = 0.0
        Me.BSTrib = 0.0
        Me.VSTrib = 0.0
        Me.VFrete = 0.0
        Me.VSeguro = 0.0
        Me.VIPI = 0.0
        Me.VOutro = 0.0
        Me.VISS = 0.0
        Me.VProd = 0.0
        Me.VServ = 0.0
        Me.Placa = ""
        Me.Printer = False
        Me.Editado = False
        Me.CX = False
        Me.Conv = ""
        Me.Origem = ""
        Me.Close = False
        Me.CUsuario = 0
        Me.Status = ""
        Me.VdocAp = 0.0
        Me.VDocAV = 0.0
        Me.Desab = False
        Me.NRemNFe = ""
        Me.StatusRemNFe = ""
        Me.DocNFe = ""
        Me.Contingencia = False
        Me.StatusNFe = ""
        Me.NProt = ""
        Me.CaminProt = ""
        Me.NFe = False
        Me.NTrans = ""
        Me.CGCTrans = ""
        Me.UFPlaca = ""
        Me.EndTrans = ""
        Me.CidTrans = ""
        Me.UFTrans = ""
        Me.IETrans = ""
        Me.TFrete = ""
        Me.Quant = 0.0
        Me.Especie = ""
        Me.Marca = ""
        Me.Numero = ""
        Me.PBruto = 0.0
        Me.PLiq = 0.0
        Me.VimpIMp = 0.0
        Me.VCofins = 0.0
        Me.VirPJ = 0.0
        Me.VCsLL = 0.0
        Me.VPis = 0.0
        Me.VBPisCOfins = 0.0
        Me.FORMA = 0
        ' No brackets are needed here because a member name written after "Me." is not parsed as
        ' the Alias keyword.
        Me.Alias = ""
        Me.ValorAlias = ""
        Me.NLote = 0
        Me.Lote = False
        Me.Devol = False
        Me.DevolParc = False
        Me.CCFOPP = 0
        Me.CCSTP = 0
        Me.Banco = False
        Me.ObsTrib = ""
        Me.Duplic = False
        Me.Contrato = False
        Me.Carteira = False
        Me.Boleto = False
        Me.CTEC = 0
        ' XMLString is the last property the constructor sets, and it also starts as an empty
        ' string rather than Nothing.
        Me.XMLString = ""
    End Sub
    ''' <summary>
    ''' ID is 0 until a caller assigns it. The class does not prevent two instances from sharing the
    ''' same ID.
    ''' </summary>
    Public Property ID As Int32
    Public Property Doc As String
    ''' <summary>
    ''' DEmis is a Nullable(Of Date) and has no value after construction. Check HasValue before
    ''' reading .Value, which throws InvalidOperationException when the property is empty.
    ''' </summary>
    Public Property DEmis As Date?
    Public Property CCliFor As Int32
    Public Property NCliFor As String
    Public Property CLocal As Int32
    Public Property CVend As Int32
    Public Property CCoi As Int32
    Public Property CCusto As Int32
    Public Property CTrans As Int32
    Public Property CDiv As Int32
    Public Property CCult As Int32
    Public Property CIndic As Int32
    Public Property Bruto As Double
    Public Property SubTot As Double
    Public Property Acresc As Double
    Public Property iDesc As Double
    Public Property Desc As Double
    Public Property Entrada As Double
    Public Property VDoc As Double
    Public Property CDoc As Double
    Public Property Obs As String
    Public Property TRcbto As String
    Public Property Cheque As Boolean
    Public Property Cartao As Boolean
    Public Property NParc As Int32
    Public Property BICMS As Double
    Public Property VICMS As Double
    Public Property BSTrib As Double
    Public Property VSTrib As Double
    Public Property VFrete As Double
    Public Property VSeguro As Double
    Public Property VIPI As Double
    Public Property VOutro As Double
    Public Property VISS As Double
    Public Property VProd As Double
    Public Property VServ As Double
    Public Property Placa As String
    Public Property Printer As Boolean
    Public Property Editado As Boolean
    Public Property CX As Boolean
    Public Property Conv As String
    ''' <summary>
    ''' DConv is also nullable and is left empty by the constructor, just like DEmis.
    ''' </summary>
    Public Property DConv As Date?
    Public Property Origem As String
    Public Property Close As Boolean
    Public Property CUsuario As Int32
    ''' <summary>
    ''' HEmis is a separate nullable Date from DEmis. The two are never synchronised, so each must
    ''' be set on its own.
    ''' </summary>
    Public Property HEmis As Date?
    Public Property Status As String
    Public Property VdocAp As Double
    Public Property VDocAV As Double
    Public Property Desab As Boolean
    Public Property NRemNFe As String
    Public Property StatusRemNFe As String
    Public Property DocNFe As String
    Public Property Contingencia As Boolean
    Public Property StatusNFe As String
    Public Property NProt As String
    Public Property CaminProt As String
    Public Property NFe As Boolean
    Public Property NTrans As String
    Public Property CGCTrans As String
    Public Property UFPlaca As String
    Public Property EndTrans As String
    Public Property CidTrans As String
    Public Property UFTrans As String
    Public Property IETrans As String
    Public Property TFrete As String
    Public Property Quant As Double
    Public Property Especie As String
    Public Property Marca As String
    Public Property Numero As String
    Public Property PBruto As Double
    Public Property PLiq As Double
    Public Property VimpIMp As Double
    Public Property VCofins As Double
    Public Property VirPJ As Double
    Public Property VCsLL As Double
    Public Property VPis As Double
    Public Property VBPisCOfins As Double
    Public Property FORMA As Int32
    ''' <summary>
    ''' The brackets are required because Alias is a reserved keyword in Visual Basic. Code that
    ''' declares or references this member without a qualifier must keep the brackets.
    ''' </summary>
    Public Property [Alias] As String
    Public Property ValorAlias As String
    Public Property NLote As Int32
    Public Property Lote As Boolean
    Public Property Devol As Boolean
    Public Property DevolParc As Boolean
    ''' <summary>
    ''' CCFOPP and CCSTP are plain Int32 values that start at 0. The class does not check them
    ''' against any list of allowed codes.
    ''' </summary>
    Public Property CCFOPP As Int32
    Public Property CCSTP As Int32
    Public Property Banco As Boolean
    Public Property ObsTrib As String
    Public Property Duplic As Boolean
    Public Property Contrato As Boolean
    Public Property Carteira As Boolean
    Public Property Boleto As Boolean
    Public Property CTEC As Int32
    Public Property XMLString As String
End Class
