' Calls ModificoStatusUltimoNUmeroNFC on a new ObterUltimaNFCeDao with numero and status
' unchanged, and returns True on success. A False result or any error is raised as
' AlterarSituacaoUltimoNumeroUsadoNFCeException, which keeps the message but not the original
' exception.
Imports Vendas.DAL
Public Class AlterarSituacaoUltimoNumeroUsadoNFCeBo

    Private _AlterarSituacaoUltimoNumeroUsadoNFCe As ObterUltimaNFCeDao
    Public Function AlterarSituacaoUltimoNumeroUsadoNFCe(numero As String, status As Integer) As Boolean
        Try
            _AlterarSituacaoUltimoNumeroUsadoNFCe = New ObterUltimaNFCeDao
            Dim deuCerto As Boolean = _AlterarSituacaoUltimoNumeroUsadoNFCe.ModificoStatusUltimoNUmeroNFC(numero, status)
            If deuCerto = False Then
                Throw New AlterarSituacaoUltimoNumeroUsadoNFCeException()
            Else
                Return deuCerto
            End If
        Catch ex As Exception
            Throw New AlterarSituacaoUltimoNumeroUsadoNFCeException(ex.Message)
        Finally
            _AlterarSituacaoUltimoNumeroUsadoNFCe = Nothing
        End Try
    End Function

End Class
