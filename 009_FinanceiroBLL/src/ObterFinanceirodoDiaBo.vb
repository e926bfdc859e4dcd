' Returns the DataSet that ObterFinanceirodoDiaDao builds for the day's charts, taking no filters.
' A new DAO is made on each call and cleared in Finally. A Nothing result or any exception reaches
' callers as ObterFinanceirodoDiaExceptions, carrying only the original message.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL
Public Class ObterFinanceirodoDiaBo

    Private _FinanceiroDia As ObterFinanceirodoDiaDao
    Dim financeiro As New DataSet

    Public Function ObterFinanceiroDiaGraficos() As DataSet

        Try
            _FinanceiroDia = New ObterFinanceirodoDiaDao
            financeiro = _FinanceiroDia.ObterFinanceiroDiaGraficos

            If financeiro Is Nothing Then
                Throw New ObterFinanceirodoDiaExceptions()
            End If

            Return financeiro

        Catch ex As Exception
            Throw New ObterFinanceirodoDiaExceptions(ex.Message)

        Finally
            _FinanceiroDia = Nothing
        End Try

    End Function
End Class
