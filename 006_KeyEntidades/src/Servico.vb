''' <summary>
''' Holds values with no logic: five decimal amounts, an integer code and five strings, none given
''' defaults, so the strings start as Nothing.
''' </summary>
Public Class Servico
    Public Property ADesc As Decimal
    Public Property CProd As Integer
    Public Property Doc As String
    Public Property NProd As String
    Public Property Quant As Decimal
    Public Property Ref As String
    Public Property TipoProduto As String
    Public Property UN As String
    Public Property VTot As Decimal
    Public Property VUn1 As Decimal
    Public Property VUn2 As Decimal
End Class
