' Runs the document listing through a new ObterRelacaoDocumentosDao, passing every optional filter
' unchanged, and returns the DataTable it builds. A Nothing result or any error is raised as
' ObterRelacaoDocumentosExceptions.
Imports System.Data
Imports Vendas.DAL


Public Class ObterRelacaoDocumentosBo

    Private _ObterRelacaoDocumentos As ObterRelacaoDocumentosDao

    ''' <summary>
    ''' Each call overwrites this table with the DAO's result, so the instance keeps the last table
    ''' it handed to a caller.
    ''' </summary>
    Dim relacaoDocumentos As New DataTable


    Public Function ObterRelacaoDocumentos(Optional Tipo As String = "", Optional Convertido As String = "", Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional sParametro As String = "", Optional Vercanceladas As String = "", Optional ByVal fiscal As Boolean? = Nothing) As DataTable
        Try
            _ObterRelacaoDocumentos = New ObterRelacaoDocumentosDao
            relacaoDocumentos = _ObterRelacaoDocumentos.ObterRelacaoDocumentos(Tipo, Convertido, dInicio, dTFim, sParametro, Vercanceladas, fiscal)
            If relacaoDocumentos Is Nothing Then
                Throw New ObterRelacaoDocumentosExceptions
            Else
                Return relacaoDocumentos
            End If
        Catch ex As Exception
            Throw New ObterRelacaoDocumentosExceptions(ex.Message)
        Finally
            _ObterRelacaoDocumentos = Nothing
        End Try
    End Function

End Class
