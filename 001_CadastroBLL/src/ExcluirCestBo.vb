''' <summary>
''' Passes codigo_tbc to ExcluirCestDao and returns True, or throws ExcluirCESTExceptions when the
''' DAO returns False or raises an error; the DAO reference is dropped afterwards.
''' </summary>
Public Class ExcluirCestBo
    Private _ExclurCest As Cadastro.DAL.ExcluirCestDao

    Public Function ExcluirCest(ByVal codigo_tbc As Integer) As Boolean
        Try
            _ExclurCest = New Cadastro.DAL.ExcluirCestDao
            Dim _ret As Boolean
            _ret = _ExclurCest.ExcluirCest(codigo_tbc)
            If _ret = False Then
                Throw New ExcluirCESTExceptions
            End If
            Return _ret
        Catch ex As Exception
            Throw New ExcluirCESTExceptions(ex.Message)
        Finally
            _ExclurCest = Nothing
        End Try
    End Function
End Class
