''' <summary>
''' Lists card movements (CX_CARTAO). Each filter applies only when its argument is non-empty,
''' above zero or set; the text filters match anywhere in the value, DCompBco the exact day, and
''' porOnde names the date column of the range. Ordered by that column, then ID.
''' </summary>
Public Class ObterRelacaoCX_CartaoDao

    Public Function ObterRelacaoCX_Cartao(Optional Origem As String = "", Optional NBCO As String = "", Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional NBand As String = "", Optional CBand As Integer = 0, Optional Valor As Double = 0, Optional DCompBco As Date? = Nothing, Optional COmp As Boolean? = Nothing, Optional CCLifor As Integer = 0, Optional NClifor As String = "", Optional OBS As String = "", Optional ID As Integer = 0, Optional porOnde As String = "DVenc", Optional cbco As Integer = 0) As DataTable

        Return ListarMovimentos("CX_CARTAO", porOnde, dtInicio, dtFim, Valor, ID, Doc, OBS,
                                Sub(f)
                                    f.Contem("Origem", Origem)
                                    f.Contem("NBCO", NBCO)
                                    f.Contem("NBand", NBand)
                                    f.Igual("CBand", CBand)
                                    f.Dia("DCompBco", DCompBco)
                                    If COmp.HasValue Then f.Add("COmp = ?", COmp.Value)
                                    f.Igual("CCLifor", CCLifor)
                                    f.Contem("NCLIFOR", NClifor)
                                    f.Igual("CBco", cbco)
                                End Sub)
    End Function

End Class

''' <summary>
''' Lists cheques (CX_CHEQUE) with the same rules as the card list; DEnv matches the exact day
''' the cheque was sent.
''' </summary>
Public Class ObterRelacaoCX_ChequeDao

    Public Function ObterRelacaoCX_Cheque(Optional venda As String = "", Optional CCor As String = "", Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional porOnde As String = "DVenc",
                                          Optional CEmit As Integer = 0, Optional NEmit As String = "", Optional Banco As String = "", Optional Valor As Double = 0,
                                          Optional CPort As Integer = 0, Optional NPOrt As String = "", Optional CDest As Integer = 0, Optional NDest As String = "",
                                          Optional OBS As String = "", Optional ID As Integer = 0, Optional DEnv As Date? = Nothing) As DataTable

        Return ListarMovimentos("CX_CHEQUE", porOnde, dtInicio, dtFim, Valor, ID, Doc, OBS,
                                Sub(f)
                                    f.Contem("Venda", venda)
                                    f.Contem("CCor", CCor)
                                    f.Igual("CEmit", CEmit)
                                    f.Contem("NEmit", NEmit)
                                    f.Contem("Banco", Banco)
                                    f.Igual("CPort", CPort)
                                    f.Contem("NPort", NPOrt)
                                    f.Igual("CDest", CDest)
                                    f.Contem("NDest", NDest)
                                    f.Dia("DEnv", DEnv)
                                End Sub)
    End Function

End Class

Friend Module ListaDeMovimentos
    ''' <summary>
    ''' The card and cheque lists: the filters they share, then those montar adds.
    ''' </summary>
    Function ListarMovimentos(tabela As String, porOnde As String, dtInicio As Date?, dtFim As Date?, Valor As Double, ID As Integer, Doc As String, OBS As String, montar As Action(Of Filtros)) As DataTable
        Dim coluna As String = Filtros.Coluna(porOnde, "DVenc")
        Return Listar(Function(f)
                          f.Contem("Doc", Doc)
                          f.Periodo(coluna, dtInicio, dtFim)
                          If Valor > 0 Then f.Add("Valor = ?", Valor)
                          f.Contem("OBS", OBS)
                          f.Igual("ID", ID)
                          montar(f)
                          Return "Select * FROM " & tabela & f.Where() & " order by " & coluna & ", ID"
                      End Function)
    End Function
End Module
