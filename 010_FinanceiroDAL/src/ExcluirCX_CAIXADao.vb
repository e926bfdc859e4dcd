Imports Key.Entidades

''' <summary>
''' Deletes cash movements (CX_CAIXA): by Id when it is above zero, otherwise by Doc, matched as a
''' prefix like the other deletes; tudo deletes every movement of the Doc even when an Id is given.
''' CCliFor narrows either when above zero. With nothing given it throws and deletes nothing.
''' </summary>
Public Class ExcluirCX_CAIXADao
    Public _CX_CAIXA As CX_CAIXA

    Public Function ExcluirCaixa(Optional tudo As Boolean = False) As Boolean
        Return Excluir("CX_CAIXA", Sub(f)
                                       If _CX_CAIXA.Id > 0 AndAlso Not tudo Then
                                           f.Igual("ID", _CX_CAIXA.Id)
                                       ElseIf _CX_CAIXA.Doc.Trim <> "" Then
                                           f.Add("Doc Like ?", _CX_CAIXA.Doc.Trim & "%")
                                       End If
                                       If Not f.Vazio Then f.Igual("CCliFor", _CX_CAIXA.CCliFor)
                                   End Sub)
    End Function
End Class

''' <summary>
''' Deletes card movements (CX_CARTAO) in the way cheques are deleted: Doc (matched anywhere), ID
''' and CCLifor, each when given, all joined with And; with none it throws.
''' </summary>
Public Class ExcluirCX_CARTAODao
    Public _CX_CARTAO As CX_CARTAO

    Public Function ExcluirCaixa_Cartao() As Boolean
        Return Excluir("CX_CARTAO", Sub(f)
                                        f.Contem("Doc", _CX_CARTAO.DOC)
                                        f.Igual("ID", _CX_CARTAO.ID)
                                        f.Igual("CCLifor", _CX_CARTAO.CCLifor)
                                    End Sub)
    End Function
End Class

''' <summary>
''' Deletes safe movements (CX_COFRE): by ID when given, otherwise by the document kept in Origem2
''' (prefix) narrowed by Origem1 and CCLifor when given; with nothing given it throws.
''' </summary>
Public Class ExcluirCX_COFREDao
    Public _CX_COFRE As CX_COFRE

    Public Function ExcluirCaixa_COfre() As Boolean
        Return Excluir("CX_COFRE", Sub(f)
                                       If _CX_COFRE.ID.GetValueOrDefault > 0 Then
                                           f.Igual("ID", _CX_COFRE.ID.Value)
                                       ElseIf _CX_COFRE.Origem2.Trim <> "" Then
                                           f.Add("Origem2 Like ?", _CX_COFRE.Origem2.Trim & "%")
                                           f.Contem("Origem1", _CX_COFRE.Origem1, True)
                                           f.Igual("CCLifor", _CX_COFRE.CCLifor)
                                       End If
                                   End Sub)
    End Function
End Class

''' <summary>
''' Deletes paid titles (CX_PAGAS) as received ones are deleted: by ID when it is above zero,
''' otherwise by Doc prefix, and then only when the paid list finds that Doc. Returns False, with
''' nothing deleted, when neither is given or the Doc is not found.
''' </summary>
Public Class Excluircx_PagasDao
    Public _CX_Pagas As CX_PAGAS

    Public Function Excluircx_Pagas() As Boolean
        Dim id As Integer = _CX_Pagas.ID.GetValueOrDefault
        If id <= 0 Then
            If _CX_Pagas.Doc.Trim = "" Then Return False
            Dim achou As DataTable = New ObterrelacaoContasPagasDao().ObterrelacaoContasPagas(Doc:=_CX_Pagas.Doc.Trim)
            If achou.Rows.Count = 0 Then Return False
        End If
        Return Excluir("CX_PAGAS", Sub(f)
                                       If id > 0 Then f.Igual("ID", id) Else f.Add("Doc Like ?", _CX_Pagas.Doc.Trim & "%")
                                   End Sub)
    End Function
End Class
