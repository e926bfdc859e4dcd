''' <summary>
''' A standalone data object with an explicit default on every property and no logic.
''' </summary>
Public Class PARCELA

    Public Sub New()
    End Sub

    Public Property ID As Integer = 0
    Public Property Doc As String = ""
    ''' <summary>
    ''' Nullable, so an absent date stays Nothing rather than Date.MinValue.
    ''' </summary>
    Public Property DVenc As Date? = Nothing
    Public Property Valor As Double = 0
    Public Property Origem As String = ""
    Public Property Desab As Boolean = False

End Class
