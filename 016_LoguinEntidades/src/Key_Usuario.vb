''' <summary>
''' One row of KEY_USUARIO, as UsuarioDao reads it.
''' </summary>
Public Class Key_Usuario
    Public Property CUsuario As Integer = 0
    Public Property NUsuario As String = ""
    Public Property Senha As String = ""
    Public Property Dias As Integer = 0
    Public Property CCLifor As Integer = 0
    Public Property DSenha As String = ""
    Public Property Admin As Boolean = False
    Public Property Depart As String = ""
    Public Property TerminalLog As String = ""
    Public Property Logado As Boolean = False
    Public Property ObsLog As String = ""
    Public Property Obs As String = ""
    Public Property Desab As Boolean = False
    Public Property CCusto As Integer = 1
    Public Property BANCO As String = ""
    Public Property LOCAL As String = ""
End Class
