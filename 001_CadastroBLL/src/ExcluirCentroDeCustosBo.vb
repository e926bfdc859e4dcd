''' <summary>
''' Deletes the CX_CUSTO the caller puts in _CX_CUSTO by passing it to ExcluirCentroDeCustosDao; a
''' False result or any error is rethrown as ExcluirCentroDeCustosExceptions with only the message,
''' so callers see True or an exception.
''' </summary>
Public Class ExcluirCentroDeCustosBo
    Public _CX_CUSTO As Key.Entidades.CX_CUSTO

    Private _ExcluirCentroDeCusto As Cadastro.DAL.ExcluirCentroDeCustosDao

    Public Function ExcluirCentroDeCustos() As Boolean
        Try
            _ExcluirCentroDeCusto = New Cadastro.DAL.ExcluirCentroDeCustosDao
            _ExcluirCentroDeCusto._CX_CUSTO = _CX_CUSTO

            Dim _ret As Boolean
            _ret = _ExcluirCentroDeCusto.ExcluirCentroDeCustos()

            If _ret = False Then
                Throw New ExcluirCentroDeCustosExceptions
            End If

            Return _ret
        Catch ex As Exception
            Throw New ExcluirCentroDeCustosExceptions(ex.Message)
        Finally
            _ExcluirCentroDeCusto = Nothing
        End Try
    End Function
End Class
