''' <summary>
''' The last prices a product was sold at, from the exit lines (Tipo S) of ES_PRODUTO.
''' </summary>
Public Class ObterUltimosValoresNegociadosProdutoDao

    ''' <summary>
    ''' The newest Registros lines of product Cprod, only those of client oCCLifor when above 0.
    ''' </summary>
    Public Function ObterUltimosValoresNegociadosProduto(Cprod As Integer, Registros As Integer, oCCLifor As Integer) As DataTable
        Dim f As New Filtro
        f.Add("ES.CProd = ? AND ES.Tipo = ?", Cprod, "S")
        f.Codigo("ES.CCliFor", oCCLifor)
        Return f.Consultar("SELECT TOP " & Registros & " ES.DEmis, ES.Doc, ES.CCliFor, C.NClifor, ES.Quant, ES.VUn1, ES.ADesc, ES.VTot FROM ES_PRODUTO AS ES LEFT JOIN CLIFOR AS C ON ES.CCliFor = C.CClifor",
                           " ORDER BY ES.DEmis DESC, ES.ID DESC")
    End Function
End Class
