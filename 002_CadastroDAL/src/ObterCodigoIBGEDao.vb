Public Class ObterCodigoIBGEDao
    ''' <summary>The CLI_IBGE row with that state (NUF) and city name, or Nothing.</summary>
    Public Function ObterCodigoIBGE(ByVal UF As String, ByVal Cidade As String) As CLI_IBGE
        Dim tabela As DataTable = ComandoSimples.Consultar("SELECT * FROM CLI_IBGE WHERE NUF=@p0 AND NCid=@p1", UF, Cidade)
        If tabela.Rows.Count = 0 Then Return Nothing
        Dim r As DataRow = tabela.Rows(0)
        Return New CLI_IBGE With {.CUF = r("CUF").ToString, .NUF = r("NUF").ToString, .Estado = r("Estado").ToString,
                                  .CCid = r("CCid").ToString, .NCid = r("NCid").ToString}
    End Function
End Class
