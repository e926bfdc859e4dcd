''' <summary>
''' Stores a request (a message or a permission asked of another user) in SOLICIT.
''' </summary>
Public Class AdicionarSolicitDao

    ''' <summary>
    ''' Controle is the request's number as the caller built it ("CO000042"). Blank texts are not
    ''' written.
    ''' </summary>
    Public Function AdicionarSolicit(Controle As String, Cusuario As Integer, NUsuario As String, Senha As String, TipoRecado As String, Recado As String, Obs As String, Doc As String, status As Boolean, NMaq As String) As Boolean
        Return Inserir("SOLICIT", New With {Controle, .CUsuario = Cusuario, NUsuario, Senha, TipoRecado, Recado, Obs, Doc, .Status = status, NMaq})
    End Function
End Class
