''' <summary>
''' The e-mail addresses of one client (CCliFor), oldest first; column Email holds the address.
''' </summary>
Public Class ObterRelacaoEmailsClienteDao
    Public Function ObterRelacaoEmailsCliente(ByVal CCliFor As Integer) As DataTable
        Return ComandoSimples.Consultar("SELECT * FROM CLI_EMAIL WHERE CCliFor=@p0 ORDER BY ID", CCliFor)
    End Function
End Class
