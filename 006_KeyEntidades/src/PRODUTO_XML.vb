''' <summary>
''' Links a supplier's product code, as it comes in the supplier's NF-e XML, to a local product.
''' </summary>
Public Class PRODUTO_XML
    Public Property ID As Integer = 0
    Public Property CProd As Integer = 0
    Public Property CCliFor As Integer = 0
    Public Property cProdXML As String = ""
    Public Property xProd As String = ""
End Class
