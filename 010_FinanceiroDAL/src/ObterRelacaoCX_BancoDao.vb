''' <summary>
''' Lists bank movements (CX_BANCO) with their account and bank names, in the way of the safe
''' list: each filter applies only when its argument is non-empty or above zero. JoinCaixa adds the
''' matching cash row (same Doc, nature and value), which statusCX, CUsuario, CCX and tipoDoc need;
''' tentarCheque adds the cheque of the same Doc, which _chequeEnvcado ("S" sent, "N" not) needs.
''' aDComp "S" keeps compensated movements and "N" the others; aOrdem names the order column.
''' </summary>
Public Class ObterRelacaoCX_BancoDao

    Public Function ObterRelacaoCX_Banco(Optional origem As String = "", Optional CBco As Integer = 0, Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional porOnde As String = "DVenc", Optional CConta As Integer = 0, Optional NConta As String = "", Optional Natu As String = "", Optional Valor As Double = 0, Optional COrigem As Integer = 0, Optional NOrigem As String = "", Optional CDestino As Integer = 0, Optional NDestino As String = "", Optional OBS As String = "", Optional ID As Integer = 0, Optional JoinCaixa As Boolean = False, Optional statusCX As String = "", Optional CUsuario As Integer = 0, Optional CCX As Integer = 0, Optional NBanco As String = "", Optional tipoDoc As String = "", Optional _chequeEnvcado As String = "", Optional tentarCheque As Boolean = False, Optional aDComp As String = "", Optional aOrdem As String = "") As DataTable

        Return Listar(Function(f)
                          f.Contem("CX_BANCO.Origem", origem)
                          f.Igual("CX_BANCO.CBco", CBco)
                          f.Contem("CX_BANCO.Doc", Doc)
                          f.Periodo("CX_BANCO." & Filtros.Coluna(porOnde, "DVenc"), dtInicio, dtFim)
                          f.Igual("CX_BANCO.CConta", CConta)
                          f.Contem("CX_CONTA.NConta", NConta)
                          f.Contem("CX_BANCO.Natu", Natu, True)
                          If Valor > 0 Then f.Add("CX_BANCO.Valor = ?", Valor)
                          f.Igual("CX_BANCO.COrigem", COrigem)
                          f.Contem("CX_BANCO.NOrigem", NOrigem)
                          f.Igual("CX_BANCO.CDestino", CDestino)
                          f.Contem("CX_BANCO.NDestino", NDestino)
                          f.Contem("CX_BANCO.OBS", OBS)
                          f.Igual("CX_BANCO.ID", ID)
                          f.Contem("CX_CAIXA.Status", statusCX)
                          f.Igual("CX_CAIXA.CUsuario", CUsuario)
                          f.Igual("CX_CAIXA.CCx", CCX)
                          f.Contem("BCO.NBco", NBanco)
                          f.Contem("CX_CAIXA.Tipo", tipoDoc)
                          If _chequeEnvcado.Trim <> "" Then f.Add("CX_CHEQUE.DEnv Is " & If(_chequeEnvcado.Trim.ToUpper = "S", "Not ", "") & "Null")
                          If aDComp.Trim <> "" Then f.Add("CX_BANCO.DComp Is " & If(aDComp.Trim.ToUpper = "S", "Not ", "") & "Null")
                          Dim campos As String = "CX_BANCO.*, CX_CONTA.NConta, BCO.NBco"
                          Dim de As String = "((CX_BANCO LEFT JOIN CX_CONTA ON CX_BANCO.CConta = CX_CONTA.CConta) LEFT JOIN BCO ON CX_BANCO.CBco = BCO.CBco)"
                          If JoinCaixa Then
                              campos &= ", CX_CAIXA.CCx, CX_CAIXA.CUsuario, CX_CAIXA.Status, CX_CAIXA.Forma, CX_CAIXA.Tipo, CX_CAIXA.ID as IDCX"
                              de = "(" & de & " LEFT JOIN CX_CAIXA ON (CX_BANCO.Doc = CX_CAIXA.Doc) AND (CX_BANCO.Natu = CX_CAIXA.Natu) AND (CX_BANCO.Valor = CX_CAIXA.Valor))"
                          End If
                          If tentarCheque Then
                              campos &= ", CX_CHEQUE.DEnv, CX_CHEQUE.ID as IDCheque"
                              de = "(" & de & " LEFT JOIN CX_CHEQUE ON CX_BANCO.Doc = CX_CHEQUE.Doc)"
                          End If
                          Return "Select " & campos & " FROM " & de & f.Where() & " order by CX_BANCO." & Filtros.Coluna(aOrdem, "DMov") & ", CX_BANCO.ID"
                      End Function)
    End Function

End Class
