Imports Key
Public Class ObterRelacaoTelefonesClienteBo
    Dim _novaRelacao As Cadastro.DAL.ObterRelacaoTelefonesClienteDao
    Public _clifor As Entidades.Pessoa
    Dim _relacao As New List(Of Entidades.TelefonesCliente)
    ''' <summary>
    ''' Returns the phones for the Pessoa handed to the data layer.
    ''' </summary>
    Public Function ObterRelacaoTelefonesCliente() As List(Of Entidades.TelefonesCliente)
        Try
            _novaRelacao = New Cadastro.DAL.ObterRelacaoTelefonesClienteDao
            _novaRelacao._Pessoa = _clifor
            _relacao = _novaRelacao.ObterRelacaoTelefonesCliente()
            Return _relacao
        Catch ex As Exception
            ' Only the message is carried over; the caught exception is not attached as inner.
            Throw New ObterRelacaoTelefonesClienteExceptions(ex.Message())
        Finally
            _novaRelacao = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The form the NF-e writer calls: by client code, as a table. The blank filters it passes
    ''' after the code are not applied.
    ''' </summary>
    Public Function ObterRelacaoTelefonesCliente(ByVal CClifor As Integer, ByVal ParamArray filtros() As String) As DataTable
        Try
            Return (New Cadastro.DAL.ObterRelacaoTelefonesClienteDao With {._Pessoa = New Entidades.Pessoa With {.IdClifor = CClifor}}).ObterTabela()
        Catch ex As Exception
            Throw New ObterRelacaoTelefonesClienteExceptions(ex.Message())
        End Try
    End Function
End Class
