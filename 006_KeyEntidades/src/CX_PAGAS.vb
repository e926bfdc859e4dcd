''' <summary>
''' Holds one record as a plain set of auto-implemented properties, with no methods or validation.
''' Every String starts as an empty string and every Integer and Double as zero, so a new instance
''' carries no Nothing text or numbers. ID and all Date? fields start as Nothing. Desab and Sinc are
''' nullable Booleans that start as False but can later be set to Nothing.
''' </summary>
Public Class CX_PAGAS

    Public Property ID As Integer?

    Public Property DMov As Date?

    Public Property Origem1 As String = ""

    Public Property Origem2 As String = ""

    Public Property CCliFor As Integer = 0
    Public Property NCliFor As String = ""
    Public Property CConta As Integer = 0
    Public Property CMoeda As Integer = 0
    Public Property TDoc As String = ""
    Public Property Bco As String = ""
    Public Property DEmis As Date?
    Public Property DVenc As Date?
    Public Property Doc As String = ""
    Public Property Valor As Double = 0
    Public Property Pago As Double = 0
    Public Property Juro As Double = 0
    Public Property iDesc As Double = 0
    Public Property Desc As Double = 0
    Public Property DDesc As Date?
    Public Property Obs1 As String = ""
    Public Property Obs2 As String = ""
    Public Property CCusto As Integer = 0
    Public Property TPgto As String = ""
    Public Property CBco As Integer = 0
    Public Property Cheque As String = ""
    Public Property CVend As Integer = 0
    Public Property COutro As Integer = 0
    Public Property Forma As String = ""
    Public Property Desab As Boolean? = False
    Public Property Sinc As Boolean? = False

End Class
