' Updates the PRODUTO_XML in _prod_XML through AlterarProdXMLDao; a False result or any error
' surfaces as AlterarProxXMLExceptions.
Imports Key

Public Class AlterarProdXMLBo
    Dim _mudarProdXML As Cadastro.DAL.AlterarProdXMLDao
    Public _prod_XML As Entidades.PRODUTO_XML
    Function AlterarProdXML() As Boolean
        Try
            _mudarProdXML = New Cadastro.DAL.AlterarProdXMLDao
            _mudarProdXML._PROD_XML = _prod_XML
            Dim _ret As Boolean
            _ret = _mudarProdXML.AlterarProdXML()
            If _ret = False Then
                ' This bare exception is caught just below and rewrapped, so callers get True or
                ' an exception, never False.
                Throw New Exception()
            End If
            Return _ret
        Catch ex As Exception
            Throw New AlterarProxXMLExceptions(ex.Message())
        Finally
            _mudarProdXML = Nothing
        End Try
    End Function
End Class
