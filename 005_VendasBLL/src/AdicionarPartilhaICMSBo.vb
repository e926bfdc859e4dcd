' Forwards ufOrigem, ufDestino, tipo_pessoa and the aplicar flag unchanged to a new
' AdicionarPartilhaICMSDao. Success returns True. A False result or any error is raised as
' ObterRelacaoGenericExceptions and keeps only the message text.
Imports Vendas.DAL


Public Class AdicionarPartilhaICMSBo

    Private _nova As AdicionarPartilhaICMSDao

    Public Function AdicionarPartilhaICMS(ufOrigem As String, ufDestino As String, tipo_pessoa As String, aplicar As Boolean) As Boolean
        Try
            _nova = New AdicionarPartilhaICMSDao
            Dim adic_ As Boolean = _nova.AdicionarPartilhaICMS(ufOrigem, ufDestino, tipo_pessoa, aplicar)
            If adic_ = False Then
                Throw New ObterRelacaoGenericExceptions()
            Else
                Return adic_
            End If
        Catch ex As Exception
            Throw New ObterRelacaoGenericExceptions(ex.Message)
        Finally
            _nova = Nothing
        End Try
    End Function

End Class
