' Gets the DataSet from ObterVendasDiaaDiaMes on a new ObterVendasDiaaDiaDao, keeps it in the
' ObterVendasDiaaDia field and returns it. A Nothing result or any error is raised as
' ObterVendasDiaaDiaExceptions with the message only.
Imports System.Data
Imports Vendas.DAL

Public Class ObterVendasDiaaDiaBol

    Private _ObterVendasDiaaDia As ObterVendasDiaaDiaDao
    Dim ObterVendasDiaaDia As New DataSet
    Public Function ObterVendasDiaaDiaMes() As DataSet
        Try
            _ObterVendasDiaaDia = New ObterVendasDiaaDiaDao
            ObterVendasDiaaDia = _ObterVendasDiaaDia.ObterVendasDiaaDiaMes()
            If ObterVendasDiaaDia Is Nothing Then
                Throw New ObterVendasDiaaDiaExceptions
            Else
                Return ObterVendasDiaaDia
            End If
        Catch ex As Exception
            Throw New ObterVendasDiaaDiaExceptions(ex.Message)
        Finally
            _ObterVendasDiaaDia = Nothing
        End Try
    End Function
End Class
