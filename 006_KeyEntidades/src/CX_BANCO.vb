''' <summary>
''' A plain data record with auto-properties and no logic; dates and amounts are nullable, so an
''' unset one stays Nothing, while strings start empty and integers start at zero.
''' </summary>
Public Class CX_BANCO

    Public Property ID As Integer = 0
    Public Property Origem As String = ""
    Public Property CBco As Integer = 0
    Public Property Doc As String = ""
    Public Property DMov As Date?
    Public Property DEmis As Date?
    Public Property DVenc As Date?
    Public Property CConta As Integer = 0
    Public Property Natu As String = ""
    Public Property Debito As Double? = Nothing
    Public Property Credito As Double? = Nothing
    Public Property Valor As Double? = Nothing

    Public Property DComp As Date?

    Public Property COrigem As Integer = 0
    Public Property NOrigem As String = ""
    Public Property CDestino As Integer = 0
    Public Property NDestino As String = ""
    Public Property OBS As String = ""
    ''' <summary>
    ''' Nullable but starts as False, so it holds Nothing only when Nothing is explicitly assigned.
    ''' </summary>
    Public Property Desab As Boolean? = False
    Public Property Venda As String = ""

End Class
