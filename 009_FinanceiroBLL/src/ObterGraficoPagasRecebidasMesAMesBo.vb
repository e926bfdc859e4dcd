' Hands an optional date to ObterGraficoAPagasRecebidasMesAMesDao and returns its DataTable as is.
' The DAO is created on each call and dropped in Finally, and the relacao field holds the last
' result.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterGraficoPagasRecebidasMesAMesBo

    Private _ObterPrevisao As ObterGraficoAPagasRecebidasMesAMesDao
    Dim relacao As New DataTable

    Public Function ObterGraficoAPagasRecebidasMesAMes(Optional datas As Date? = Nothing) As DataTable

        Try
            _ObterPrevisao = New ObterGraficoAPagasRecebidasMesAMesDao
            relacao = _ObterPrevisao.ObterGraficoAPagasRecebidasMesAMes(datas)

            If relacao Is Nothing Then
                Throw New ObterGraficoExceptions()
            End If

            Return relacao

        Catch ex As Exception
            ' Every failure leaves as ObterGraficoExceptions holding only ex.Message, including
            ' the Nothing check above. The original stack trace and inner exception are not
            ' attached.
            Throw New ObterGraficoExceptions(ex.Message)

        Finally
            _ObterPrevisao = Nothing
        End Try

    End Function

End Class
