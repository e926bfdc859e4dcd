' Fetches document products through a new ObterRelacaoProdutosDocumentoDao, passing every filter
' unchanged, and returns the DataTable. A Nothing result or any error becomes
' ObterRelacaoProdutosDocumentoExceptions, which keeps only the message.
Imports System.Data
Imports Vendas.DAL


Public Class ObterRelacaoProdutosDocumentoBo

    Private _ObterRelacaoProdutosDocumento As ObterRelacaoProdutosDocumentoDao

    ''' <summary>
    ''' Holds the last table returned, since each call replaces it with the DAO's result.
    ''' </summary>
    Dim relacaoProdutosDocumento As New DataTable

    ''' <summary>
    ''' Every filter is optional. Unlike ObterRelacaoFatura, likes defaults to False here, and
    ''' NotasRef stays Nothing unless a value is given.
    ''' </summary>
    Public Function ObterRelacaoProdutosDocumentos(Optional Documento As String = "", Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional CClifor As Integer = 0, Optional CGru As Integer = 0, Optional CSub As Integer = 0, Optional CSec As Integer = 0, Optional CProd As Integer = 0, Optional NProd As String = "", Optional nClifor As String = "", Optional likes As Boolean = False, Optional _tipoES As String = "", Optional ByVal NotasRef As Boolean? = Nothing) As DataTable
        Try
            _ObterRelacaoProdutosDocumento = New ObterRelacaoProdutosDocumentoDao
            relacaoProdutosDocumento = _ObterRelacaoProdutosDocumento.ObterRelacaoProdutosDocumentos(Documento, dInicio, dTFim, CClifor, CGru, CSub, CSec, CProd, NProd, nClifor, likes, _tipoES, NotasRef)
            If relacaoProdutosDocumento Is Nothing Then
                Throw New ObterRelacaoProdutosDocumentoExceptions
            Else
                Return relacaoProdutosDocumento
            End If
        Catch ex As Exception
            Throw New ObterRelacaoProdutosDocumentoExceptions(ex.Message)
        Finally
            _ObterRelacaoProdutosDocumento = Nothing
        End Try
    End Function

End Class
