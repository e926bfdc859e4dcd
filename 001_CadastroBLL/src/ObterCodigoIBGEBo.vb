Public Class ObterCodigoIBGEBo
    ''' <summary>
    ''' The CLI_IBGE row of the city in the state (its NUF, e.g. "SP"), or Nothing when there is
    ''' none. The installer passes a blank third argument; it is not applied.
    ''' </summary>
    Public Function ObterCodigoIBGE(ByVal UF As String, ByVal Cidade As String, ByVal ParamArray filtros() As String) As Key.Entidades.CLI_IBGE
        Try
            Return New Cadastro.DAL.ObterCodigoIBGEDao().ObterCodigoIBGE(UF, Cidade)
        Catch ex As Exception
            Throw New ObterCodigoIBGEExceprions(ex.Message)
        End Try
    End Function
End Class
