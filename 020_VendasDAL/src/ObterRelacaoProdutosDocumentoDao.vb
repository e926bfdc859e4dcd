''' <summary>
''' Lists the product lines of ES_PRODUTO (ES) with the product's group, subgroup and section
''' (from PRODUTO) and the client's or supplier's name (from CLIFOR).
''' </summary>
Public Class ObterRelacaoProdutosDocumentoDao

    ''' <summary>
    ''' Blank, zero or Nothing filters add no condition. Documento, NProd and nClifor are matched
    ''' anywhere when likes, otherwise whole; _tipoES is the line's Tipo (E entry, S exit);
    ''' NotasRef keeps the lines of documents with (True) or without (False) an NF-e in VENDA.
    ''' </summary>
    Public Function ObterRelacaoProdutosDocumentos(Documento As String, dInicio As Date?, dTFim As Date?, CClifor As Integer, CGru As Integer, CSub As Integer, CSec As Integer, CProd As Integer, NProd As String, nClifor As String, likes As Boolean, _tipoES As String, NotasRef As Boolean?) As DataTable
        Dim f As New Filtro
        f.Texto("ES.Doc", Documento, likes)
        f.Periodo("ES.DEmis", dInicio, dTFim)
        f.Codigo("ES.CCliFor", CClifor)
        f.Codigo("P.CGru", CGru)
        f.Codigo("P.CSub", CSub)
        f.Codigo("P.CSec", CSec)
        f.Codigo("ES.CProd", CProd)
        f.Texto("ES.NProd", NProd, likes)
        f.Texto("C.NClifor", nClifor, likes)
        f.Texto("ES.Tipo", _tipoES, False)
        If NotasRef.HasValue Then f.Add("V.NFe = ?", NotasRef.Value)
        Return f.Consultar("SELECT ES.*, P.CGru, P.CSub, P.CSec, C.NClifor FROM ((ES_PRODUTO AS ES LEFT JOIN PRODUTO AS P ON ES.CProd = P.CProd) LEFT JOIN CLIFOR AS C ON ES.CCliFor = C.CClifor) LEFT JOIN VENDA AS V ON ES.Doc = V.Doc",
                           " ORDER BY ES.DEmis DESC, ES.ID")
    End Function
End Class
