' Forwards Controle, TipoRecado and Status to a new AlterarSolicitDao, along with obs, cusuario,
' nusuario and senha, which default to empty strings. Success returns True. A False result or any
' error reaches the caller as AlterarSolicitExceptions with the message only.
Imports Vendas.DAL

Public Class AlterarSolicitBo

    Private _AlterarSolicit As AlterarSolicitDao

    Public Function AlterarSolicit(ByVal Controle As String, TipoRecado As String, Status As Boolean, Optional obs As String = "", Optional cusuario As String = "", Optional nusuario As String = "", Optional senha As String = "") As Boolean
        Try
            _AlterarSolicit = New AlterarSolicitDao
            Dim _AlterarSolicit_ As Boolean = _AlterarSolicit.AlterarSolicit(Controle, TipoRecado, Status, obs, cusuario, nusuario, senha)
            If _AlterarSolicit_ = False Then
                Throw New AlterarSolicitExceptions()
            Else
                Return _AlterarSolicit_
            End If
        Catch ex As Exception
            Throw New AlterarSolicitExceptions(ex.Message)
        Finally
            _AlterarSolicit = Nothing
        End Try
    End Function

End Class
