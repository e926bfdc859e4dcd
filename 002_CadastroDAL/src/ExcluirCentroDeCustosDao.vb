Public Class ExcluirCentroDeCustosDao
    Public _CX_CUSTO As CX_CUSTO

    Public Function ExcluirCentroDeCustos() As Boolean
        ComandoSimples.Executar("DELETE FROM CX_CCUSTO WHERE CCusto=@p0", _CX_CUSTO.CCusto)
        Return True
    End Function
End Class
