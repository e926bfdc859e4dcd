Public Class ExcluirClienteDao
    Public _Pessoa As Pessoa

    Public Function ExcluirCliente() As Boolean
        ComandoSimples.Executar("DELETE FROM CLIFOR WHERE CCliFor=@p0", _Pessoa.IdClifor)
        Return True
    End Function
End Class
