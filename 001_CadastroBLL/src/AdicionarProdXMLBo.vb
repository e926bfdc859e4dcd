' Saves the PRODUTO_XML held in _prod_XML through AdicionarProdXMLDao, reporting a False result or
' any error as AdicionarProdXMLExceptions.
Imports Key

Public Class AdicionarProdXMLBo
    Dim _novoProdXML As Cadastro.DAL.AdicionarProdXMLDao
    ''' <summary>
    ''' Must be set by the caller before AdicionarProdXML runs; it is handed to the DAO unchanged.
    ''' </summary>
    Public _prod_XML As Entidades.PRODUTO_XML
    Function AdicionarProdXML() As Boolean
        Try
            _novoProdXML = New Cadastro.DAL.AdicionarProdXMLDao
            _novoProdXML._PROD_XML = _prod_XML
            Dim _ret As Boolean
            _ret = _novoProdXML.AdicionarProdXML()
            If _ret = False Then
                Throw New Exception()
            End If
            Return _ret
        Catch ex As Exception
            Throw New AdicionarProdXMLExceptions(ex.Message())
        Finally
            _novoProdXML = Nothing
        End Try
    End Function
End Class
