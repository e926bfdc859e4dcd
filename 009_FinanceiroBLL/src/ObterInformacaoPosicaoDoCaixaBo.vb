' Reads the cash-position table from ObterInformacaoPosicaoDoCaixaDao without filters and returns
' it. The DAO is made per call and cleared in Finally. A Nothing result, or any exception, is
' rethrown as ObterInformacaoPosicaoDoCaixaExceptions that keeps only the message text.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL
Public Class ObterInformacaoPosicaoDoCaixaBo

    Private _CaixaPosicao As ObterInformacaoPosicaoDoCaixaDao
    Dim caixa As New DataTable

    Public Function ObterInformacaoPosicaoDoCaixa() As DataTable

        Try
            _CaixaPosicao = New ObterInformacaoPosicaoDoCaixaDao
            caixa = _CaixaPosicao.ObterInformacaoPosicaoDoCaixa

            If caixa Is Nothing Then
                Throw New ObterInformacaoPosicaoDoCaixaExceptions()
            End If

            Return caixa

        Catch ex As Exception
            Throw New ObterInformacaoPosicaoDoCaixaExceptions(ex.Message)

        Finally
            _CaixaPosicao = Nothing
        End Try

    End Function

End Class
