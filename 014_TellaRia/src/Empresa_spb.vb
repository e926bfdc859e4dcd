''' <summary>
''' Plain data holder of auto-implemented public properties: an Integer Id, String fields, the
''' Boolean ativa and the Double valor_mensal, with no validation or logic.
''' </summary>
Public Class Empresa_spb


    Public Property Id As Integer
    Public Property cnpj As String
    Public Property nome As String
    Public Property apelido As String
    Public Property sincronizando As String
    Public Property ultimo_usuario_sincronizado As String
    Public Property ativa As Boolean
    Public Property status As String
    Public Property pix As String
    Public Property versao_app_cliente As String
    Public Property valor_mensal As Double


End Class
