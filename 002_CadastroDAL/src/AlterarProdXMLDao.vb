''' <summary>Rewrites the link whose ID is in _PROD_XML with all its other members.</summary>
Public Class AlterarProdXMLDao
    Public _PROD_XML As PRODUTO_XML

    Public Function AlterarProdXML() As Boolean
        With _PROD_XML
            ComandoSimples.Executar("UPDATE PRODUTO_XML SET CProd=@p0, CCliFor=@p1, cProdXML=@p2, xProd=@p3 WHERE ID=@p4",
                                    .CProd, .CCliFor, .cProdXML, .xProd, .ID)
        End With
        Return True
    End Function
End Class
