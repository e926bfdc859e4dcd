''' <summary>
''' The phones of the client in _Pessoa (IdClifor is its CCliFor), oldest first.
''' </summary>
Public Class ObterRelacaoTelefonesClienteDao
    Public _Pessoa As Pessoa

    Public Function ObterTabela() As DataTable
        Return ComandoSimples.Consultar("SELECT * FROM CLI_FONE WHERE CCliFor=@p0 ORDER BY ID", _Pessoa.IdClifor)
    End Function

    Public Function ObterRelacaoTelefonesCliente() As List(Of TelefonesCliente)
        Return ObterTabela().AsEnumerable().Select(Function(r) New TelefonesCliente With {
            .ID = r("ID"), .CCliFor = r("CCliFor"), .Fone = r("Fone").ToString, .Contato = r("Contato").ToString}).ToList()
    End Function
End Class
