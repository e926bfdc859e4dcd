''' <summary>
''' Holds one record's values as plain auto-properties with no logic of its own. Strings start empty
''' and numbers start at zero, while the date fields and the last two fields are nullable, so a
''' missing value stays Nothing instead of turning into a default.
''' </summary>
Public Class AReceber
    Public Property ID As Integer = 0
    Public Property Origem1 As String = ""
    Public Property Origem2 As String = ""
    Public Property NNumero As String = ""
    Public Property CCliFor As Integer = 0
    Public Property NCliFor As String = ""
    Public Property Forma As Integer = 0
    Public Property CLocal As Integer = 0
    Public Property CConta As Integer = 0
    Public Property CMoeda As Integer = 0
    Public Property Bco As String = ""
    Public Property TDoc As String = ""
    ''' <summary>
    ''' DMov, DEmis, DVenc and DDesc have no initializer, so each is Nothing until set; callers must
    ''' check HasValue before reading Value.
    ''' </summary>
    Public Property DMov As Date?
    Public Property Doc As String = ""
    Public Property DEmis As Date?
    Public Property DVenc As Date?

    Public Property DDesc As Date?
    Public Property Valor As Double = 0
    Public Property Saldo As Double = 0
    Public Property Obs1 As String = ""
    Public Property CVend As Integer = 0
    Public Property CCusto As Integer = 0
    Public Property COutro As Integer = 0
    Public Property CF As String = ""
    Public Property NF As String = ""
    Public Property CPR As String = ""
    Public Property CCob As String = ""
    Public Property Desab As Boolean = False
    Public Property Juro As Double = 0
    Public Property multa As Double = 0
    Public Property iDesc As Double = 0
    ''' <summary>
    ''' Unlike Desab, this Boolean is nullable and starts as Nothing, so unset and False stay
    ''' distinct.
    ''' </summary>
    Public Property IGPM As Boolean? = Nothing
    Public Property AIGPM As Double? = Nothing
End Class
