Public Class ExcluirProdXMLDao
    Public _PROD_XML As PRODUTO_XML

    Public Function ExcluirProgXML() As Boolean
        ComandoSimples.Executar("DELETE FROM PRODUTO_XML WHERE ID=@p0", _PROD_XML.ID)
        Return True
    End Function
End Class
