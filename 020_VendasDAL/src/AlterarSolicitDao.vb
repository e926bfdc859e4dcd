''' <summary>
''' Updates a request of SOLICIT, found by its control.
''' </summary>
Public Class AlterarSolicitDao

    ''' <summary>
    ''' Writes the status and every text given; a blank one leaves its column as stored. False
    ''' when no request has that control.
    ''' </summary>
    Public Function AlterarSolicit(Controle As String, TipoRecado As String, Status As Boolean, obs As String, cusuario As String, nusuario As String, senha As String) As Boolean
        Return Alterar("SOLICIT", New With {Controle, TipoRecado, Status, .Obs = obs, .CUsuario = cusuario, .NUsuario = nusuario, .Senha = senha}, "Controle")
    End Function
End Class
