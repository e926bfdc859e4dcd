''' <summary>
''' One payable entry (a row of APAGAR); strings start empty and numbers at zero, as in AReceber.
''' </summary>
Public Class Apagar
    Public Property ID As Integer = 0
    Public Property Doc As String = ""
    Public Property Origem1 As String = ""
    Public Property Origem2 As String = ""
    Public Property JuroM As Double = 0
    Public Property CCliFor As Integer = 0
    Public Property NCliFor As String = ""
    Public Property Forma As Integer = 0
    Public Property COutro As Integer = 0
    Public Property CConta As Integer = 0
    Public Property CMoeda As Integer = 0
    Public Property Bco As String = ""
    Public Property TDoc As String = ""
    Public Property DMov As Date?
    Public Property DEmis As Date?
    Public Property DVenc As Date?
    Public Property DDesc As Date?
    Public Property Valor As Double = 0
    Public Property Saldo As Double = 0
    Public Property Obs1 As String = ""
    Public Property CVend As Integer = 0
    Public Property CCusto As Integer = 0
    Public Property Desc As Double = 0
    Public Property iDesc As Double = 0
    Public Property Juro As Double = 0
    Public Property Multa As Double = 0
    Public Property Desab As Boolean = False
End Class
