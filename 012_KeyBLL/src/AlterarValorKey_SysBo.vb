''' <summary>
''' Sets the value (Dados) of one configuration key of KEY_SYS, adding the key when it is not
''' there yet. The installer passes the key as a number or as its text.
''' </summary>
Public Class AlterarValorKey_SysBo
    Public Function AlterarValorKey_Sys(ByVal Valor As String, ByVal Chave As Int32, Optional ByVal Nome As String = "") As Boolean
        Return New AlterarValorKey_SysDao().AlterarValorKey_Sys(Valor, Chave, Nome)
    End Function
End Class
