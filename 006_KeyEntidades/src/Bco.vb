''' <summary>
''' Carries one record's values as auto-properties with no behaviour. Strings default to empty, and
''' CBco and CCorrentista default to zero.
''' </summary>
Public Class Bco
    Public Property CBco As Integer = 0
    Public Property NBco As String = ""
    Public Property Agencia As String = ""
    Public Property Cid As String = ""
    Public Property UF As String = ""
    Public Property Fone As String = ""
    Public Property CCor As String = ""
    Public Property Correntista As String = ""
    ''' <summary>
    ''' Normal, Desab and Homol are nullable Booleans with no initializer, so each stays Nothing
    ''' until assigned and must be handled apart from False.
    ''' </summary>
    Public Property Normal As Boolean?
    Public Property Printer As String = ""
    Public Property Desab As Boolean?
    Public Property CCorrentista As Integer = 0
    Public Property Carteira As String = ""
    Public Property seqBanco As String = ""
    Public Property PostoCop As String = ""
    Public Property seqLocal As String = ""
    Public Property TipoCobranca As String = ""
    Public Property TipoCarteira As String = ""
    Public Property Filler1 As String = ""
    Public Property Filler2 As String = ""
    Public Property Homol As Boolean?
    Public Property digAg As String = ""
    Public Property digCC As String = ""
    ''' <summary>
    ''' Id here is a String, unlike the Integer ID in AReceber.
    ''' </summary>
    Public Property Id As String = ""
End Class
