''' <summary>
''' Lists cash movements (CX_CAIXA) with the joins the Bo's own query uses: the account, the party
''' (CLI) and the cashier (FUN, by CCx). Each filter applies only when its argument is non-empty,
''' above zero or set. refinar makes the text filters "contains" (False: exact); TUDOMESMO also
''' lists disabled rows; diferenteAbertura/diferenteEncerramento leave out the ABERTURA/FECHAMENTO
''' rows; _CaixaAberto keeps the rows of a cashier's day with no FECHAMENTO row (True) or with one
''' (False); _Banco and _cheque keep the rows of Tipo BANCO or CHEQUE (or all others);
''' apenasaCONCILIAR keeps the rows not CONCILIADO (or only those); _VENDA is the exact Doc and
''' _hmovas the exact HMOv; CCusto keeps the documents paid or received with that cost centre.
''' </summary>
Public Class ObterRelacaoCX_CaixaDao

    Public Function ObterRelacaoCX_Caixa(Optional origem1 As String = "", Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional CConta As Integer = 0, Optional NConta As String = "", Optional Natu As String = "", Optional Valor As Double = 0, Optional CClifor As Integer = 0, Optional NClifor As String = "", Optional OBS As String = "", Optional ID As Integer = 0, Optional Status As String = "", Optional CCx As Integer = 0, Optional CDestino As Integer = 0, Optional Forma As String = "", Optional CUsuario As Integer = 0, Optional diferenteAbertura As Boolean = False, Optional diferenteEncerramento As Boolean = False, Optional _Tipo As String = "", Optional _CaixaAberto As Boolean? = Nothing, Optional TUDOMESMO As Boolean = False, Optional _Banco As VariantType? = Nothing, Optional _cheque As Boolean? = Nothing, Optional porOnde As String = "DEmis", Optional _VENDA As String = "", Optional _hmovas As String = "", Optional apenasaCONCILIAR As Boolean? = Nothing, Optional refinar As Boolean = True, Optional CCusto As Integer = 0) As DataTable

        Return Listar(Function(f)
                          Dim exato As Boolean = Not refinar
                          f.Contem("CX_CAIXA.Origem1", origem1, exato)
                          f.Contem("CX_CAIXA.Doc", Doc, exato)
                          f.Periodo("CX_CAIXA." & Filtros.Coluna(porOnde, "DEmis"), dtInicio, dtFim)
                          f.Igual("CX_CAIXA.CCOnta", CConta)
                          f.Contem("CX_CONTA.NConta", NConta)
                          f.Contem("CX_CAIXA.Natu", Natu, True)
                          If Valor > 0 Then f.Add("CX_CAIXA.Valor = ?", Valor)
                          f.Igual("CX_CAIXA.CCliFor", CClifor)
                          f.Contem("CLI.NCliFor", NClifor, exato)
                          f.Contem("CX_CAIXA.OBS", OBS, exato)
                          f.Igual("CX_CAIXA.ID", ID)
                          f.Contem("CX_CAIXA.Status", Status, True)
                          f.Igual("CX_CAIXA.CCx", CCx)
                          f.Igual("CX_CAIXA.CDestino", CDestino)
                          f.Contem("CX_CAIXA.Forma", Forma, exato)
                          f.Igual("CX_CAIXA.CUsuario", CUsuario)
                          If diferenteAbertura Then f.Add("(CX_CAIXA.Origem1 Is Null Or CX_CAIXA.Origem1 <> 'ABERTURA')")
                          If diferenteEncerramento Then f.Add("(CX_CAIXA.Origem1 Is Null Or CX_CAIXA.Origem1 <> 'FECHAMENTO')")
                          f.Contem("CX_CAIXA.Tipo", _Tipo, True)
                          If _CaixaAberto.HasValue Then f.Add(If(_CaixaAberto.Value, "NOT ", "") & "EXISTS (SELECT F.ID FROM CX_CAIXA AS F WHERE F.Origem1 = 'FECHAMENTO' AND F.CCx = CX_CAIXA.CCx AND F.DMov = CX_CAIXA.DMov)")
                          If Not TUDOMESMO Then f.Add("CX_CAIXA.Desab = false")
                          f.SimNao(If(_Banco.HasValue, CBool(_Banco.Value), CType(Nothing, Boolean?)), "CX_CAIXA.Tipo = 'BANCO'", "(CX_CAIXA.Tipo Is Null Or CX_CAIXA.Tipo <> 'BANCO')")
                          f.SimNao(_cheque, "CX_CAIXA.Tipo = 'CHEQUE'", "(CX_CAIXA.Tipo Is Null Or CX_CAIXA.Tipo <> 'CHEQUE')")
                          f.Contem("CX_CAIXA.Doc", _VENDA, True)
                          f.Contem("CX_CAIXA.HMOv", _hmovas, True)
                          f.SimNao(apenasaCONCILIAR, "(CX_CAIXA.Status Is Null Or CX_CAIXA.Status <> 'CONCILIADO')", "CX_CAIXA.Status = 'CONCILIADO'")
                          If CCusto > 0 Then f.Add("(CX_CAIXA.Doc IN (SELECT Doc FROM CX_PAGAS WHERE CCusto = ?) OR CX_CAIXA.Doc IN (SELECT Doc FROM CX_RECEBIDAS WHERE CCusto = ?))", CCusto, CCusto)
                          Return "Select CX_CAIXA.*, CX_CONTA.NConta, CLI.NCliFor, FUN.Fant FROM ((CX_CAIXA LEFT JOIN CX_CONTA ON CX_CAIXA.CCOnta = CX_CONTA.CConta) " &
                                 " LEFT JOIN CLIFOR as CLI ON CX_CAIXA.CCliFor = CLI.CCliFor) LEFT JOIN CLIFOR as FUN ON CX_CAIXA.CCx = FUN.CCliFor " &
                                 f.Where() & " order by CX_CAIXA.DMov, CX_CAIXA.ID"
                      End Function)
    End Function

End Class
