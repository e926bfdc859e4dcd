''' <summary>
''' Sinc's state: the logged company, the plan and sync flags the app sends, the MySQL server that
''' the installer (011) sets, the app answers last read and the local rows waiting to go up.
''' </summary>
Partial Public Class Sinc

#Region "Set by the installer"
    Public DadosEmpresaLogada As Key.Entidades.Key_Empresa
    Public Shared ipservidorMYSQL As String
    Public Shared portansql As String
    Public Shared dtConfigGeral As DataTable
    ' The vendor's database on that server; they are not among the keys 011 reads.
    Public Shared nomeBancodeDados As String
    Public Shared usuarioBancodeDados As String
    Public Shared senhaBancodeDados As String
    ' Seconds; the connectors' own default.
    Public Shared tempoparaEsperarConexaoMysql As Integer = 15
#End Region

#Region "The company's plan in the app"
    Public Shared oIDdaEmpresaBubble As String = ""
    Public Shared verificaEmpresaExiste As Object
    Public Shared empresa_ativa_app As Boolean
    Public Shared usaoapp As Boolean
    Public Shared valormensal As Double
    Public Shared carencia As Integer
    Public Shared vencimentocarencia As String
    Public Shared pix As String = ""
    Public Shared valordopix As Double
    Public Shared dados_recebedor_pix As String
    Public Shared sinc_orcamentos As Boolean
    Public Shared sinc_os_pedidos As Boolean
    Public Shared sinc_pagar_pagas As Boolean
    Public Shared sinc_receber_recebidas As Boolean
    Public Shared sinc_produtos As Boolean
    Public Shared sinc_fiscal As Boolean
    Public Shared sinc_planodecontas As Boolean
    Public Shared sinc_pessoas As Boolean
    Public Shared sinc_vendas As Boolean
    Public Shared forcar_upgradeLOCAL As Boolean
    Public Shared xml_contator As Boolean
    Public Shared email_contador As String
    Public Shared versao_app_Desenvolvedor As String
#End Region

#Region "The client registry on the MySQL server and the billing it drives"
    Public Shared dtDadosClienteMysql As DataTable
    Public Shared dtDadosClienteMysql_JOIN As DataTable
    Public Shared _stringToQrCode_ As String = ""
    Public Shared _textParcelas_ As String = ""
    Public Shared _somarCampoPIX_ As Double = 0.0
    Public Shared _status_ As String = "Ativa"
    Public Shared _situacao_ As String = "Sua empresa não possui parcelas em aberto com NORTEVALE."
    Public Shared tonomeiodeumprocesso As Boolean = False
    Public tosemConexaoComServidorMysql As Boolean
    Public retornostrErroMysql As String = ""
#End Region

#Region "App answers last read"
    Public desSerealizaEmprea As Empresa.Root
    Public desSerealizaEmprea_Desenvolvedor As Empresa.Root
    Public desSerealizaAtualizar_dados_empresa As Atualizar_dados_empresa.Root
    Public desSerealizaProduto As Produto.Root
    Public desSerealizaPessoas As Pessoas.Root
    Public desSerealizaenderecos_cliente As enderecos_cliente.Root
    Public desSerealizaPlanodeContas As PlanodeContas.Root
    Public desSerealizaAreceber As ContasAreceber.Root
    Public desSerealizaApagar As ContasApagar.Root
    Public desSerealizaPagas As ContasPagas.Root
    Public deSerealizaSaldoGeral As Saldos.Root
    Public deSerealizaContas As Contas.Root
    Public deSerealizausers_sinc As User_sinc.Root
    Public resultSDataset As DataSet
    Public resultSDatasetADKS As DataSet
    Public Retornoresponse As RestSharp.RestResponse
    Public idSaldoGeral As String = ""
#End Region

#Region "Local rows and ids"
    Public Carregaprodutos As DataTable
    Public CarregaPlanodeContas As DataTable
    Public Carregaenderecos_cliente As DataTable
    Public Carregapessoas As DataTable
    Public Carregaareceber As DataTable
    Public Carregarecebidas As DataTable
    Public Carregaapagar As DataTable
    Public Carregapagas As DataTable
    Public idDoAreceber As Integer
    Public idDoApagar As Integer
    Public forcarBaixaAReceberInterno As Boolean
    Public forcarBaixaApagarInterno As Boolean
    Private _AlteracaoGenericaBo As GENERIC.BLL.AlterarporQueryBo
#End Region

#Region "Results of CriarCamposSincNasTabelas"
    Public verificareceber As Boolean
    Public verificapagar As Boolean
    Public verificapagas As Boolean
    Public verificarecebidas As Boolean
    Public verificarclientes As Boolean
    Public verificaCX_Conta As Boolean
    Public verificarProdutos As Boolean
    Public verifica_cli_local As Boolean
#End Region

End Class
