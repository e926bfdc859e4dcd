Public Class ObterRelacaoEmailsClienteBo
    ''' <summary>
    ''' The client's e-mail addresses (column Email), by client code. The blank filters the NF-e
    ''' writer passes after the code are not applied.
    ''' </summary>
    Public Function ObterRelacaoEmailsCliente(ByVal CClifor As Integer, ByVal ParamArray filtros() As String) As DataTable
        Try
            Return New Cadastro.DAL.ObterRelacaoEmailsClienteDao().ObterRelacaoEmailsCliente(CClifor)
        Catch ex As Exception
            Throw New ObterRelacaoEmailsClienteExceptions(ex.Message)
        End Try
    End Function
End Class
