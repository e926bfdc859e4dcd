''' <summary>
''' The password expiry date of a user (KEY_USUARIO.DSenha), as text.
''' </summary>
Public Class ValidadeSenha
    Public Property ValidadeSenha As String = ""
End Class
