''' <summary>
''' Fills a text box's autocomplete list with the city names of a state, or with the states,
''' from CLI_IBGE.
''' </summary>
Public Class ObterRelacaoCidadesBo
    Public Sub ObterRelacaoCidades(ByVal caixa As TextBox, ByVal UF As String)
        Preencher(caixa, Function(dao) dao.ObterRelacaoCidades(UF))
    End Sub

    Public Sub ObterRelacaoEstados(ByVal caixa As TextBox)
        Preencher(caixa, Function(dao) dao.ObterRelacaoEstados())
    End Sub

    Private Sub Preencher(ByVal caixa As TextBox, ByVal ler As Func(Of Cadastro.DAL.ObterRelacaoCidadesDao, String()))
        Try
            Dim lista As New AutoCompleteStringCollection
            lista.AddRange(ler(New Cadastro.DAL.ObterRelacaoCidadesDao))
            caixa.AutoCompleteCustomSource = lista
            caixa.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            caixa.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Throw New ObterRelacaoCidadesExceptions(ex.Message)
        End Try
    End Sub
End Class
