''' <summary>
''' The app data API answers a search as {"response": {"results": [...]}}; each class below names
''' one object type of it, with the fields the sync reads or sends.
''' </summary>
Public Class RaizApp(Of T)
    Public Property response As RespostaApp(Of T)
End Class

Public Class RespostaApp(Of T)
    Public Property results As List(Of T)
End Class

''' <summary>An object that is only looked up for its id.</summary>
Public Class ObjetoApp
    Public Property _id As String
End Class

Public Class Empresa
    Public Class Root
        Inherits RaizApp(Of Result)
    End Class

    Public Class Result
        Inherits ObjetoApp
        Public Property ativa As Boolean
        Public Property nome As String
        Public Property fantasia As String
        Public Property cnpj_cpf As String
        Public Property cidade As String
        Public Property email As String
        Public Property telefone As String
        Public Property integrado_join As Boolean
        Public Property usaoapp As Boolean
        Public Property valormensal As Double
        Public Property pix As String
        Public Property valordopix As Double
        Public Property dados_recebedor_pix As String
        Public Property carencia As Integer
        Public Property vencimentocarencia As String
        Public Property sinc_orcamentos As Boolean
        Public Property sinc_os_pedidos As Boolean
        Public Property sinc_pagar_pagas As Boolean
        Public Property sinc_receber_recebidas As Boolean
        Public Property sinc_produtos As Boolean
        Public Property sinc_fiscal As Boolean
        Public Property sinc_planodecontas As Boolean
        Public Property sinc_pessoas As Boolean
        Public Property forcar_upgrade_local As Boolean
        Public Property xml_contator As Boolean
        Public Property email_contador As String
        Public Property versao_app_desenvolvedor As String
    End Class
End Class

''' <summary>A payment entered in the app, with or without a local payable.</summary>
Public Class ContasPagas
    Public Class Root
        Inherits RaizApp(Of Result)
    End Class

    Public Class Result
        Inherits ObjetoApp
        Public Property documento As String
        Public Property codigo_cliente As String
        Public Property nome_cliente As String
        Public Property codigo_contagerencial As String
        Public Property tipo_doc As String
        Public Property pagamento As Date
        Public Property valor As Double
        Public Property vpago As Double
        Public Property aorigem2 As String
        Public Property banco As String
        Public Property ccusto As String
        Public Property descricao_centrodecustos As String
    End Class
End Class

Public Class User_sinc
    Public Class Root
        Inherits RaizApp(Of Result)
    End Class

    Public Class Result
        Inherits ObjetoApp
        Public Property pode_sincr As Boolean
    End Class
End Class

''' <summary>A bank account of the company in the app.</summary>
Public Class Contas
    Public Class Root
        Inherits RaizApp(Of Result)
    End Class

    Public Class Result
        Inherits ObjetoApp
        Public Property conta As String
    End Class
End Class

Public Class Saldos
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class Produto
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class enderecos_cliente
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class Pessoas
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class PlanodeContas
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class ContasAreceber
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class ContasApagar
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class ContasRecebidas
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class

Public Class Atualizar_dados_empresa
    Public Class Root
        Inherits RaizApp(Of ObjetoApp)
    End Class
End Class
