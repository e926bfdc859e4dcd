''' <summary>
''' Holds one row of values as public auto-properties, with no behavior beyond initialization. The
''' constructor sets every String property to an empty string, so callers reading them get "" rather
''' than Nothing. Every numeric, Date and Boolean property is nullable and starts as Nothing, so an
''' unset value can be told apart from zero or False. Nothing here validates or relates the fields;
''' any arithmetic between them is left to the code that fills or reads the object.
''' </summary>
Public Class ES_PRODUTO


    ''' <summary>
    ''' Only the strings and DEmis are assigned here. DEmis gets Nothing explicitly, which is
    ''' already its default as a nullable Date.
    ''' </summary>
    Public Sub New()
        Doc = ""
        Tipo = ""
        DEmis = Nothing
        NProd = ""
        Ref = ""
        Un = ""
        CST = ""
        CCFOP = ""
        Obs = ""
        Origem1 = ""
        Status = ""
        Origem = ""
        CSTPIS = ""
        CSTCOFINS = ""


    End Sub

    ''' <summary>
    ''' ID is nullable, so a new instance carries no identifier until one is assigned.
    ''' </summary>
    Public Property ID As Integer?
    Public Property Doc As String
    Public Property Tipo As String
    Public Property CCOI As Integer?
    Public Property DEmis As Date?
    Public Property CCliFor As Integer?
    Public Property CProd As Integer?
    Public Property NProd As String
    Public Property Ref As String
    Public Property Un As String
    Public Property QEmb As Double?
    Public Property Quant As Double?
    Public Property EFisico As Double?
    Public Property EFiscal As Double?
    Public Property SFisico As Double?
    Public Property SFiscal As Double?
    Public Property EFisicoP As Double?
    Public Property EFiscalP As Double?
    Public Property SFisicoP As Double?
    Public Property SFiscalP As Double?
    Public Property CUn As Double?
    Public Property VUn1 As Double?
    Public Property VUn2 As Double?
    Public Property VTot As Double?
    Public Property VICMSST2 As Double?
    Public Property VFRETE2 As Double?
    Public Property ADesc As Double?
    Public Property CST As String
    Public Property CCFOP As String
    Public Property AIPI As Double?
    Public Property AICMS As Double?
    Public Property VICMS As Double?
    Public Property CLote As Integer?
    Public Property CGra As Integer?
    Public Property CFunc As Integer?
    Public Property Espe As Double?
    Public Property Larg As Double?
    Public Property Comp As Double?
    Public Property Retirado As Double?
    Public Property Saldo As Double?
    Public Property Obs As String
    Public Property CSerie As Integer?
    Public Property chkEdit As Boolean?
    Public Property Origem1 As String
    Public Property Status As String
    Public Property Origem As String
    Public Property VunAv As Double?
    Public Property VunAp As Double?
    Public Property Desab As Boolean?
    Public Property BCICMS As Double?
    Public Property PBCICMS As Double?

    'entradasocomplemento da os
    Public Property VIPI As Double?
    ''' <summary>
    ''' These amounts, like the ones above, read as Nothing rather than 0 when never set, so sums
    ''' over them must handle missing values.
    ''' </summary>
    Public Property BCIPI As Double?
    Public Property BCICMSST As Double?
    Public Property AICMSST As Double?
    Public Property VICMSST As Double?
    Public Property VOUTRO As Double?
    Public Property VFRETE As Double?
    Public Property VSEGURO As Double?
    Public Property MI As Double?
    Public Property QTRIB As Double?
    Public Property VUNTRIB As Double?
    ''' <summary>
    ''' CSTPIS and CSTCOFINS are the only strings in this group and, like the others, start as ""
    ''' from the constructor.
    ''' </summary>
    Public Property CSTPIS As String
    Public Property CSTCOFINS As String
    Public Property PRBCICMS As Double?

End Class
