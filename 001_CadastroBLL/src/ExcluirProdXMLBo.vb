' Removes the PRODUTO_XML in _prod_XML through ExcluirProdXMLDao.ExcluirProgXML, turning a False
' result or any error into ExcluirProdXMLExceptions.
Imports Key

Public Class ExcluirProdXMLBo
    Dim _apagarProdXML As Cadastro.DAL.ExcluirProdXMLDao
    ''' <summary>
    ''' Set this before calling ExcluirProgXML; it is assigned to the DAO as is.
    ''' </summary>
    Public _prod_XML As Entidades.PRODUTO_XML
    Function ExcluirProgXML() As Boolean
        Try
            _apagarProdXML = New Cadastro.DAL.ExcluirProdXMLDao
            _apagarProdXML._PROD_XML = _prod_XML
            Dim _ret As Boolean
            _ret = _apagarProdXML.ExcluirProgXML()
            If _ret = False Then
                Throw New Exception()
            End If
            Return _ret
        Catch ex As Exception
            Throw New ExcluirProdXMLExceptions(ex.Message())
        Finally
            _apagarProdXML = Nothing
        End Try
    End Function
End Class
