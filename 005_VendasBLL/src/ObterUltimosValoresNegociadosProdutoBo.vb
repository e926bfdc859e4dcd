Imports System.Data
Imports Vendas.DAL

Public Class ObterUltimosValoresNegociadosProdutoBo

    ''' <summary>
    ''' Holds a DAO only during one call: each call creates a new one and the Finally block clears
    ''' it.
    ''' </summary>
    Private _UltimosValores As ObterUltimosValoresNegociadosProdutoDao

    ''' <summary>
    ''' Keeps the last returned table on the instance, so each call on the same instance overwrites
    ''' it.
    ''' </summary>
    Dim relacaoValores As New DataTable

    ''' <summary>
    ''' Registros defaults to 4 and oCCLifor to 0, and both reach the DAO as given. A Nothing
    ''' result becomes ObterUltimosValoresNegociadosProdutoExceptions.
    ''' </summary>
    Public Function ObterUltimosValoresNegociadosProduto(Cprod As Integer, Optional Registros As Integer = 4, Optional oCCLifor As Integer = 0) As DataTable
        Try
            _UltimosValores = New ObterUltimosValoresNegociadosProdutoDao
            relacaoValores = _UltimosValores.ObterUltimosValoresNegociadosProduto(Cprod, Registros, oCCLifor)
            If relacaoValores Is Nothing Then
                ' This throw sits inside the Try, so the Catch below replaces it with a new
                ' exception carrying only its message.
                Throw New ObterUltimosValoresNegociadosProdutoExceptions
            Else
                Return relacaoValores
            End If
        Catch ex As Exception
            ' Any failure, including errors from the DAO, leaves as this type with only the
            ' message; the original exception is not attached.
            Throw New ObterUltimosValoresNegociadosProdutoExceptions(ex.Message)
        Finally
            _UltimosValores = Nothing
        End Try
    End Function


End Class
