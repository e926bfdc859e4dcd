Public Class ObterRelacaoCidadesDao
    ''' <summary>The city names of one state (NUF), in alphabetical order.</summary>
    Public Function ObterRelacaoCidades(ByVal UF As String) As String()
        Return Coluna(ComandoSimples.Consultar("SELECT NCid FROM CLI_IBGE WHERE NUF=@p0 ORDER BY NCid", UF))
    End Function

    ''' <summary>Each state abbreviation (NUF) once, in alphabetical order.</summary>
    Public Function ObterRelacaoEstados() As String()
        Return Coluna(ComandoSimples.Consultar("SELECT DISTINCT NUF FROM CLI_IBGE ORDER BY NUF"))
    End Function

    Private Shared Function Coluna(ByVal tabela As DataTable) As String()
        Return tabela.AsEnumerable().Select(Function(r) r(0).ToString).ToArray()
    End Function
End Class
