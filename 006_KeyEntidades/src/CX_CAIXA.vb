''' <summary>
''' Holds one record as auto-implemented properties with no behaviour. Strings start empty, integers
''' at zero and Desab at False, so none of these read as Nothing on a new instance. Dates, Debito,
''' Credito and the three Saldo values are nullable and start as Nothing, which keeps an unset
''' amount apart from zero, unlike Valor.
''' </summary>
Public Class CX_CAIXA
    Public Property Origem1 As String = ""
    Public Property CCliFor As Integer = 0
    Public Property Id As Integer = 0
    Public Property Doc As String = ""
    Public Property DEmis As DateTime?
    Public Property Natu As String = ""
    Public Property Debito As Double? 'Debito
    Public Property Valor As Double = 0
    Public Property Credito As Double? 'Credito
    Public Property OBS As String = ""
    Public Property Desab As Boolean = False
    Public Property SaldoDisponivelEncerramento As Double?
    Public Property SaldoTotalEncerramento As Double?
    Public Property SaldoAbertura As Double?
    Public Property Status As String = ""
    Public Property CUsuario As Integer = 0
    Public Property Forma As String = ""
    Public Property Tipo As String = ""
    Public Property CDestino As Integer = 0
    Public Property CCx As Integer = 0
    Public Property HMOv As String = ""
    Public Property DMOv As DateTime?
    Public Property DComp As DateTime?
    Public Property DVenc As DateTime?
    Public Property CCOnta As Integer = 0

End Class
