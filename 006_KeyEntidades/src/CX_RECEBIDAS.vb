''' <summary>
''' Holds one record as auto-implemented properties with no methods. It shares most field names with
''' CX_PAGAS, but declares Recebido and TRcbto where that class has Pago and TPgto. It adds CLocal,
''' NF, CF, CPR and CCob and has no CBco, Cheque or Sinc. Unlike CX_PAGAS, ID is a plain Integer
''' starting at zero and Desab a plain Boolean, so neither can hold Nothing. Only the Date? fields
''' start as Nothing.
''' </summary>
Public Class CX_RECEBIDAS
    Public Property ID As Integer = 0
    Public Property Origem1 As String = ""
    Public Property Origem2 As String = ""
    Public Property CCliFor As Integer = 0
    Public Property NCliFor As String = ""
    Public Property CLocal As Integer = 0
    Public Property CConta As Integer = 0
    Public Property CMoeda As Integer = 0
    Public Property TDoc As String = ""
    Public Property Bco As String = ""
    Public Property DMov As Date?
    Public Property DEmis As Date?
    Public Property DVenc As Date?
    Public Property DDesc As Date?
    Public Property Doc As String = ""
    Public Property Valor As Double = 0
    Public Property Recebido As Double = 0
    Public Property Juro As Double = 0
    Public Property iDesc As Double = 0
    Public Property Desc As Double = 0
    Public Property Obs2 As String = ""
    Public Property Obs1 As String = ""
    Public Property CVend As Integer = 0
    Public Property CCusto As Integer = 0
    Public Property TRcbto As String = ""
    Public Property COutro As Integer = 0
    Public Property Forma As String = ""
    Public Property NF As String = ""
    Public Property CF As String = ""
    Public Property CPR As String = ""
    Public Property CCob As String = ""
    Public Property Desab As Boolean = False
End Class
