''' <summary>
''' Lists the documents of VENDA (V) with their operation (COI) and seller (VD, from CLIFOR).
''' V.Origem holds a document's kind (VENDA, PEDIDO, OS, ORCAMENTO, OBS, REQUISICAO, PCOMPRA),
''' V.NFe whether a fiscal note was issued and COI.NFE its model (55 NF-e, 65 NFC-e), V.Desab
''' whether it is cancelled and V.Conv what it was converted into.
''' </summary>
Public Class ObterRelacaoFaturaDao

    ' The enums of ObterRelacaoFaturaBo, member for member in the same order, since the Bo passes
    ' its own values.
    Public Enum TipoDoc
        NFe
        NFCe
        Ambos
        Qualquer
        NaoFiscal
        NFeNFCe
        Pedido
        OS
        ORCAMENTO
        Obs
        PedidoEOS
        Resquisicao
        PCompra
    End Enum
    Public Enum TipoVenda
        Venda
        Diverso
        Transferencia
        Devolucao
        Todas
        Convertidas
    End Enum
    Public Enum Canceladas
        Sim
        Nao
        Todos
    End Enum
    Public Enum Convertidas
        Sim
        Nao
        Todas
    End Enum
    Public Enum oQueBuscar
        NCLifor
        CCLifor
        Doc
        Origem
        Valor
        Status
        CCOi
        CVEND
        NCOI
        OBS
        Veiculo
    End Enum

    ''' <summary>
    ''' Every filter that is blank, zero or Nothing adds no condition. Tipo: NFe, NFCe (issued, by
    ''' model), NFeNFCe (any issued), NaoFiscal (none issued), Ambos (sales, issued or not),
    ''' Qualquer (all), the others a kind of document. oQue says where sParametro is sought; text
    ''' is matched anywhere when likes, otherwise whole. NFSe above 0 keeps documents with services.
    ''' naOrdemde is an ORDER BY list, newest first when blank.
    ''' </summary>
    Public Function ObterRelacaoFatura(Tipo As TipoDoc, TipoVenda As TipoVenda, VerCanceladas As Canceladas, dInicio As Date?, dTFim As Date?, nVendedor As String, Convertida As Convertidas, oQue As oQueBuscar, sParametro As String, StatusNFe As String, NFSe As Integer, CVend As Integer, GerouAreceberOuCaixa As Boolean?, _Class As String, CCoi As Integer, NCOi As String, likes As Boolean, CClifor As Integer, naOrdemde As String) As DataTable
        Dim f As New Filtro
        Select Case Tipo
            Case TipoDoc.NFe : f.Add("V.NFe = ? AND COI.NFE = ?", True, 55)
            Case TipoDoc.NFCe : f.Add("V.NFe = ? AND COI.NFE = ?", True, 65)
            Case TipoDoc.NFeNFCe : f.Add("V.NFe = ?", True)
            Case TipoDoc.NaoFiscal : f.Add("V.NFe = ?", False)
            Case TipoDoc.Ambos : f.Add("V.Origem = ?", "VENDA")
            Case TipoDoc.Pedido : f.Add("V.Origem = ?", "PEDIDO")
            Case TipoDoc.OS : f.Add("V.Origem = ?", "OS")
            Case TipoDoc.ORCAMENTO : f.Add("V.Origem = ?", "ORCAMENTO")
            Case TipoDoc.Obs : f.Add("V.Origem = ?", "OBS")
            Case TipoDoc.PedidoEOS : f.Add("V.Origem IN (?, ?)", "PEDIDO", "OS")
            Case TipoDoc.Resquisicao : f.Add("V.Origem = ?", "REQUISICAO")
            Case TipoDoc.PCompra : f.Add("V.Origem = ?", "PCOMPRA")
        End Select
        Select Case TipoVenda
            Case TipoVenda.Venda : f.Add("COI.Diverso = ? AND COI.Transf = ? AND V.Devol = ?", False, False, False)
            Case TipoVenda.Diverso : f.Add("COI.Diverso = ?", True)
            Case TipoVenda.Transferencia : f.Add("COI.Transf = ?", True)
            Case TipoVenda.Devolucao : f.Add("V.Devol = ?", True)
            Case TipoVenda.Convertidas : f.Add("V.Conv <> ''")
        End Select
        If VerCanceladas <> Canceladas.Todos Then f.Add("V.Desab = ?", VerCanceladas = Canceladas.Sim)
        f.Periodo("V.DEmis", dInicio, dTFim)
        f.Texto("VD.NClifor", nVendedor)
        Select Case Convertida
            Case Convertidas.Sim : f.Add("V.Conv <> ''")
            Case Convertidas.Nao : f.Add("(V.Conv Is Null Or V.Conv = '')")
        End Select
        If sParametro.Trim <> "" Then
            Select Case oQue
                Case oQueBuscar.CCLifor : f.Add("V.CCliFor = ?", CInt(Val(sParametro)))
                Case oQueBuscar.Valor : f.Add("V.VDoc = ?", Val(sParametro))
                Case oQueBuscar.CCOi : f.Add("V.CCoi = ?", CInt(Val(sParametro)))
                Case oQueBuscar.CVEND : f.Add("V.CVend = ?", CInt(Val(sParametro)))
                Case Else
                    Dim colunas = {"V.NCliFor", "", "V.Doc", "V.Origem", "", "V.Status", "", "", "COI.NCOI", "V.Obs", "V.Placa"}
                    f.Texto(colunas(oQue), sParametro, likes)
            End Select
        End If
        f.Texto("V.StatusNFe", StatusNFe, False)
        If NFSe > 0 Then f.Add("V.VServ > ?", 0)
        f.Codigo("V.CVend", CVend)
        If GerouAreceberOuCaixa.HasValue Then f.Add("V.CX = ?", GerouAreceberOuCaixa.Value)
        f.Texto("COI.[_Class]", _Class, False)
        f.Codigo("V.CCoi", CCoi)
        f.Texto("COI.NCOI", NCOi, likes)
        f.Codigo("V.CCliFor", CClifor)
        Return f.Consultar("SELECT V.*, COI.NCOI, VD.NClifor AS NVend FROM (VENDA AS V LEFT JOIN COI ON V.CCoi = COI.CCoi) LEFT JOIN CLIFOR AS VD ON V.CVend = VD.CClifor",
                           " ORDER BY " & If(naOrdemde.Trim = "", "V.DEmis DESC, V.ID DESC", naOrdemde))
    End Function
End Class
