' Hands an optional date to ObterGraficoAPagasRecebidasDiaADiaDao and returns its DataTable as is.
' The DAO is created on each call and released in Finally, so the instance keeps only the last
' table it returned.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterGraficoAPagasRecebidasDiaADiaBo

    Private _ObterPrevisao As ObterGraficoAPagasRecebidasDiaADiaDao
    Dim relacao As New DataTable

    Public Function ObterGraficoAPagasRecebidasDiaADia(Optional datas As Date? = Nothing) As DataTable

        Try
            _ObterPrevisao = New ObterGraficoAPagasRecebidasDiaADiaDao
            relacao = _ObterPrevisao.ObterGraficoAPagasRecebidasDiaADia(datas)

            ' Because this throw is inside the Try, the Catch replaces it with a second
            ' ObterGraficoExceptions. Only Message survives.
            If relacao Is Nothing Then
                Throw New ObterGraficoExceptions()
            End If

            Return relacao

        Catch ex As Exception
            Throw New ObterGraficoExceptions(ex.Message)

        Finally
            _ObterPrevisao = Nothing
        End Try

    End Function

End Class
