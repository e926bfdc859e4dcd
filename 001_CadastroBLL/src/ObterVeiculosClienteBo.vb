' Returns the VeiculosCliente list from ObterVeiculosClienteDao unchanged, passing it no input;
' any error is rethrown as ObterVeiculosClienteExceptios with only its message.
Imports Key

Public Class ObterVeiculosClienteBo
    Dim _relacao As Cadastro.DAL.ObterVeiculosClienteDao
    ''' <summary>
    ''' Overwritten by each call's result.
    ''' </summary>
    Dim _entidades As New List(Of Entidades.VeiculosCliente)
    Function ObterVeiculosCliente() As List(Of Entidades.VeiculosCliente)
        Try
            _relacao = New Cadastro.DAL.ObterVeiculosClienteDao
            _entidades = _relacao.ObterVeiculosCliente()
            Return _entidades
        Catch ex As Exception
            Throw New ObterVeiculosClienteExceptios(ex.Message())
        Finally
            _relacao = Nothing
        End Try
    End Function
End Class
