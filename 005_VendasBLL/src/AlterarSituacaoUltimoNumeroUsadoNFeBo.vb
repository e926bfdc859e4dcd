' Calls ModificoStatusUltimoNUmeroNF on a fresh ObterUltimaNFeDao, passing numero and status
' straight through, and returns True when it succeeds. A False result or any exception reaches the
' caller as AlterarSituacaoUltimoNumeroUsadoNFeException, built from the message alone.
Imports Vendas.DAL
Public Class AlterarSituacaoUltimoNumeroUsadoNFeBo

    Private _AlterarSituacaoUltimoNumeroUsadoNFe As ObterUltimaNFeDao
    Public Function AlterarSituacaoUltimoNumeroUsadoNFe(numero As String, status As Integer) As Boolean
        Try
            _AlterarSituacaoUltimoNumeroUsadoNFe = New ObterUltimaNFeDao
            Dim deuCerto As Boolean = _AlterarSituacaoUltimoNumeroUsadoNFe.ModificoStatusUltimoNUmeroNF(numero, status)
            If deuCerto = False Then
                Throw New AlterarSituacaoUltimoNumeroUsadoNFeException()
            Else
                Return deuCerto
            End If
        Catch ex As Exception
            Throw New AlterarSituacaoUltimoNumeroUsadoNFeException(ex.Message)
        Finally
            _AlterarSituacaoUltimoNumeroUsadoNFe = Nothing
        End Try
    End Function

End Class
