Public Class ExcluirCestDao
    ''' <summary>True once the statement has run, whether or not a row had that code.</summary>
    Public Function ExcluirCest(ByVal codigo_tbc As Integer) As Boolean
        ComandoSimples.Executar("DELETE FROM CEST WHERE codigo_tbc=@p0", codigo_tbc)
        Return True
    End Function
End Class
