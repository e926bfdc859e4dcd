''' <summary>Every product-XML link, in the order they were made.</summary>
Public Class ObterRelacaoProdXMLDao
    Public Function ObterRelacaoProdXML() As List(Of PRODUTO_XML)
        Return ComandoSimples.Consultar("SELECT * FROM PRODUTO_XML ORDER BY ID").AsEnumerable().Select(Function(r) New PRODUTO_XML With {
            .ID = r("ID"), .CProd = r("CProd"), .CCliFor = r("CCliFor"), .cProdXML = r("cProdXML").ToString, .xProd = r("xProd").ToString}).ToList()
    End Function
End Class
