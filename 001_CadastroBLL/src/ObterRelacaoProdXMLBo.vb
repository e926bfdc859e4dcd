' Fetches the PRODUTO_XML list from ObterRelacaoProdXMLDao and returns it as given; errors become
' ObterRelacaoProdXMLExceptions.
Imports Key

Public Class ObterRelacaoProdXMLBo
    Dim _relacao As Cadastro.DAL.ObterRelacaoProdXMLDao
    ''' <summary>
    ''' The initial empty list is replaced by the DAO result on each successful call.
    ''' </summary>
    Dim _entidades As New List(Of Entidades.PRODUTO_XML)
    Public Function ObterRelacaoProdXML() As List(Of Entidades.PRODUTO_XML)
        Try
            _relacao = New Cadastro.DAL.ObterRelacaoProdXMLDao
            _entidades = _relacao.ObterRelacaoProdXML()
            Return _entidades
        Catch ex As Exception
            Throw New ObterRelacaoProdXMLExceptions(ex.Message())
        Finally
            _relacao = Nothing
        End Try
    End Function
End Class
