''' <summary>
''' Sets the value of one KEY_SYS key; a key not there yet is added with that value and Nome.
''' </summary>
Public Class AlterarValorKey_SysDao
    Public Function AlterarValorKey_Sys(ByVal Valor As String, ByVal Chave As Int32, ByVal Nome As String) As Boolean
        If ComandoSimples.Executar("UPDATE KEY_SYS SET Valor=@p0 WHERE Chave=@p1", Valor, Chave) > 0 Then Return True
        Return New IncluirKey_SysDao().IncluirKey_Sys(Chave, Nome, Valor, False)
    End Function
End Class
