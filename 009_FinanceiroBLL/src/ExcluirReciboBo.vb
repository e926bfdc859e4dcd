' Deletes by Doc through ExcluirReciboDao, returning its Boolean unchanged and turning errors into
' ExcluirReciboExceptions with the same message.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirReciboBo

    Private _Excluir As ExcluirReciboDao


    Public Function ExcluirRecibo(ByVal Doc As String) As Boolean
        Try

            _Excluir = New ExcluirReciboDao
            Dim r As Boolean = _Excluir.ExcluirRecibo(Doc)
            Return r
        Catch ex As Exception

            Throw New ExcluirReciboExceptions(ex.Message)
        Finally
            _Excluir = Nothing
        End Try
    End Function

End Class
