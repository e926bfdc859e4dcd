Public Class AdicionarProdXMLDao
    Public _PROD_XML As PRODUTO_XML

    Public Function AdicionarProdXML() As Boolean
        With _PROD_XML
            ComandoSimples.Executar("INSERT INTO PRODUTO_XML (CProd, CCliFor, cProdXML, xProd) VALUES (@p0, @p1, @p2, @p3)",
                                    .CProd, .CCliFor, .cProdXML, .xProd)
        End With
        Return True
    End Function
End Class
