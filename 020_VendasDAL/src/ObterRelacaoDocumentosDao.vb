''' <summary>
''' Lists the documents of VENDA, newest first. VENDA.Origem holds a document's kind (VENDA,
''' PEDIDO, OS, ORCAMENTO, …), Conv what it was converted into and Desab whether it is cancelled.
''' </summary>
Public Class ObterRelacaoDocumentosDao

    ''' <summary>
    ''' Blank or Nothing filters add no condition. Tipo is the kind; Convertido and Vercanceladas
    ''' take "S" (only converted / cancelled ones) or "N" (only the others); sParametro is matched
    ''' anywhere in the client's name or the document; fiscal keeps the documents with or without
    ''' an NF-e.
    ''' </summary>
    Public Function ObterRelacaoDocumentos(Tipo As String, Convertido As String, dInicio As Date?, dTFim As Date?, sParametro As String, Vercanceladas As String, fiscal As Boolean?) As DataTable
        Dim f As New Filtro
        f.Texto("VENDA.Origem", Tipo, False)
        Select Case Convertido
            Case "S" : f.Add("VENDA.Conv <> ''")
            Case "N" : f.Add("(VENDA.Conv Is Null Or VENDA.Conv = '')")
        End Select
        f.Periodo("VENDA.DEmis", dInicio, dTFim)
        If sParametro.Trim <> "" Then f.Add("(VENDA.NCliFor LIKE ? OR VENDA.Doc LIKE ?)", "%" & sParametro.Trim & "%", "%" & sParametro.Trim & "%")
        Select Case Vercanceladas
            Case "S" : f.Add("VENDA.Desab = ?", True)
            Case "N" : f.Add("VENDA.Desab = ?", False)
        End Select
        If fiscal.HasValue Then f.Add("VENDA.NFe = ?", fiscal.Value)
        Return f.Consultar("SELECT * FROM VENDA", " ORDER BY VENDA.ID DESC")
    End Function
End Class
