' Calls AdicionarNumeradoresCTEe on a new ObterUltimaCTeDao, passing Loops (default 10) and
' apartirdDO (default 0) unchanged, and returns True on success. A False result or any error is
' raised as AdicionarSolicitExceptions, the same type that AdicionarSolicitBo raises.
Imports Vendas.DAL
Imports Extencoes_Solar.Solar.Extencao

Public Class AdicionarNumeradoresCTEBo

    Private _novaNumeracao As ObterUltimaCTeDao

    Public Function AdicionarNumeradoresCTE(Optional Loops As Integer = 10, Optional apartirdDO As Integer = 0) As Boolean
        Try
            _novaNumeracao = New ObterUltimaCTeDao
            Dim AddNumeradores As Boolean = _novaNumeracao.AdicionarNumeradoresCTEe(Loops, apartirdDO)
            If AddNumeradores = False Then
                Throw New AdicionarSolicitExceptions()
            Else
                Return AddNumeradores
            End If
        Catch ex As Exception
            Throw New AdicionarSolicitExceptions(ex.Message)
        Finally
            _novaNumeracao = Nothing
        End Try
    End Function
End Class
