' Passes the date range, the date column name (default "DVenc"), an account code and a grouping
' flag to ObterContasPagasMesaMesContaGerencialDao and returns its DataTable unchanged. A new DAO
' is made on each call and released in Finally. A Nothing result or any failure reaches callers as
' ObterRelacaoContasAReceberExceptions.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterContasPagasMesaMesContaGerencialBo

    Private _ObterContasPagasMesaMee As ObterContasPagasMesaMesContaGerencialDao
    Dim relacaoContas As New DataTable

    Public Function ObterContasPagasMesaMesContaGerencial(Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional porOnde As String = "DVenc", Optional CConta As Integer = 0, Optional agrupar As Boolean = False) As DataTable

        Try
            _ObterContasPagasMesaMee = New ObterContasPagasMesaMesContaGerencialDao
            relacaoContas = _ObterContasPagasMesaMee.ObterContasPagasMesaMesContaGerencial(dInicio, dTFim, porOnde, CConta, agrupar)

            ' This throw sits inside the Try, so the Catch below wraps it again and passes on only
            ' its Message. Callers therefore see one exception type for both a Nothing table and a
            ' failed query.
            If relacaoContas Is Nothing Then
                Throw New ObterRelacaoContasAReceberExceptions()
            End If

            Return relacaoContas

        Catch ex As Exception
            Throw New ObterRelacaoContasAReceberExceptions(ex.Message)

        Finally
            _ObterContasPagasMesaMee = Nothing
        End Try

    End Function

End Class
