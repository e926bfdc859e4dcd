''' <summary>
''' Holds one record as a flat set of auto-implemented properties, with no behaviour of its own.
''' String properties start as empty strings rather than Nothing. Most numeric and date properties
''' are nullable and start as Nothing. A few flags and one Double? get explicit starting values.
''' </summary>
Public Class Entrada
    ''' <summary>
    ''' Nothing until assigned, so a new instance has no ID, and reading .Value before HasValue is
    ''' True throws.
    ''' </summary>
    Public Property ID As Integer?
    Public Property CCliFor As Integer?
    Public Property DMov As Date?
    Public Property DEmis As Date?
    Public Property Doc As String = ""
    Public Property CFOP As String = ""
    Public Property Serie As String = ""
    Public Property CCusto As Integer?
    Public Property CCOI As Integer?
    Public Property CTrans As Integer?
    Public Property NResp As String = ""
    Public Property VDoc As Double?
    Public Property VProd As Double?
    Public Property BICMS As Double?
    Public Property AICMS As Double?
    Public Property VICMS As Double?
    Public Property AIPI As Double?
    Public Property VIPI As Double?
    Public Property AFrete As Double?
    Public Property VFrete As Double?
    Public Property AOutro As Double?
    Public Property VOutro As Double?
    Public Property BStrib As Double?
    Public Property VStrib As Double?
    Public Property ADesc As Double?
    Public Property VDesc As Double?
    Public Property OBS As String = ""
    Public Property FDoc As String = ""
    Public Property FDEmis As Date?
    Public Property FDVenc As Date?
    Public Property FVDoc As Double?
    Public Property FTipo As String = ""
    Public Property FForma As String = ""
    Public Property Placa As String = ""
    ''' <summary>
    ''' Fim and Contas start as True, while Desab, Conferido and Quitou start as False, so these
    ''' flags already hold a value in a fresh instance.
    ''' </summary>
    Public Property Fim As Boolean? = True
    Public Property Origem As String = ""
    Public Property Contas As Boolean? = True
    Public Property TPgto As String = ""
    Public Property Status As String = ""
    Public Property ORIGEM1 As String = ""
    Public Property Plano As String = ""
    Public Property Desab As Boolean? = False
    Public Property Conferido As Boolean? = False
    Public Property DAR As String = ""
    Public Property BCDar As Double?
    Public Property VDar As Double?
    ''' <summary>
    ''' Starts at 0, unlike the other Double? properties, which start as Nothing.
    ''' </summary>
    Public Property TDarOrig As Double? = 0
    Public Property Quitou As Boolean? = False
    ''' <summary>
    ''' Has no initializer, so it starts as Nothing rather than False like the neighbouring flags.
    ''' </summary>
    Public Property Pend As Boolean?
    Public Property TipoNF As String = ""
    Public Property CHVNFE As String = ""
    Public Property CCFOPP As String = ""
    Public Property CSTTP As String = ""
    Public Property COD_DA As String = ""
    Public Property UF_DA As String = ""
    Public Property NUM_DA As String = ""
    Public Property COD_AUT As String = ""
    ''' <summary>
    ''' An explicit Nothing initializer gives the same starting value as leaving it out.
    ''' </summary>
    Public Property DT_VCTO As Date? = Nothing
    Public Property DT_PGTO As Date? = Nothing
End Class
