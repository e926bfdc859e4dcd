''' <summary>
''' Stores one record as auto-implemented properties with no logic. Strings start empty, integers
''' and Valor start at zero, and the four dates start as Nothing. Desab is a nullable Boolean set to
''' False, so a new instance reads False, yet the property can still be set to Nothing.
''' </summary>
Public Class CX_CHEQUE
    Public Property ID As Integer = 0
    Public Property Doc As String = ""
    Public Property DMov As DateTime?
    Public Property DEmis As DateTime?
    Public Property DVenc As DateTime?
    Public Property Banco As String = ""
    Public Property CCor As String = ""
    Public Property Agencia As String = ""
    Public Property FOTO As String = ""
    Public Property OBS As String = ""
    Public Property Valor As Double = 0
    Public Property CEmit As Integer = 0
    Public Property NEmit As String = ""
    Public Property CPort As Integer = 0
    Public Property NPort As String = ""
    Public Property CDest As Integer = 0
    Public Property NDest As String = ""
    Public Property DEnv As DateTime?
    Public Property CVend As Integer = 0
    Public Property Venda As String = ""
    Public Property Desab As Boolean? = False
    Public Property DOCS_VINC As String = ""
End Class
