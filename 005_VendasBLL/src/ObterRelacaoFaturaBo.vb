' Returns the Fatura listing as a DataTable. It uses ObterRelacaoFaturaDao, or, when OSA is True,
' ObterRelacaoTMP_DOSDao searching by client name. Each attempt builds a fresh DAO, returns only a
' non-Nothing table and retries a few kinds of failure. The nested enums are the typed options
' callers pass in.
Imports System.Data
Imports Vendas.DAL

Public Class ObterRelacaoFaturaBo

    Private _ObterRelacaoFatura As ObterRelacaoFaturaDao

    Dim relacaoFatura As New DataTable

    ''' <summary>
    ''' TipoDoc, TipoVenda, Canceladas, Convertidas and oQueBuscar reach ObterRelacaoFaturaDao
    ''' unchanged, and that DAO decides what each value selects.
    ''' </summary>
    Public Enum TipoDoc
        NFe
        NFCe
        Ambos
        Qualquer
        NaoFiscal
        NFeNFCe
        Pedido
        OS
        ORCAMENTO
        Obs
        PedidoEOS
        Resquisicao
        PCompra
    End Enum
    Public Enum TipoVenda
        Venda
        Diverso
        Transferencia
        Devolucao
        Todas
        Convertidas
    End Enum
    Public Enum Canceladas
        Sim
        Nao
        Todos
    End Enum
    Public Enum Convertidas
        Sim
        Nao
        Todas
    End Enum
    Public Enum oQueBuscar
        NCLifor
        CCLifor
        Doc
        Origem
        Valor
        Status


        ''usado na voz
        CCOi
        CVEND
        NCOI
        OBS
        Veiculo
    End Enum

    Public Enum TipoParametro
        Documento
        NomeCliente
        Valor
        Obs
        NVeic
    End Enum


    ''' <summary>
    ''' With no arguments the call asks for Ambos documents of type Venda, hides cancelled ones,
    ''' accepts every conversion state, searches by NCLifor with likes True and takes the
    ''' ObterRelacaoFaturaDao path.
    ''' </summary>
    Public Function ObterRelacaoFatura(Optional Tipo As TipoDoc = TipoDoc.Ambos, Optional TipoVenda As TipoVenda = Vendas.BLL.ObterRelacaoFaturaBo.TipoVenda.Venda, Optional VerCanceladas As Canceladas = Vendas.BLL.ObterRelacaoFaturaBo.Canceladas.Nao, Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional nVendedor As String = "", Optional Convertida As Convertidas = Vendas.BLL.ObterRelacaoFaturaBo.Convertidas.Todas, Optional oQue As oQueBuscar = Vendas.BLL.ObterRelacaoFaturaBo.oQueBuscar.NCLifor, Optional sParametro As String = "", Optional StatusNFe As String = "", Optional NFSe As Integer = 0, Optional CVend As Integer = 0, Optional GerouAreceberOuCaixa As Boolean? = Nothing, Optional _Class As String = "", Optional CCoi As Integer = 0, Optional NCOi As String = "", Optional likes As Boolean = True, Optional CClifor As Integer = 0, Optional OSA As Boolean = False, Optional naOrdemde As String = "") As DataTable
        ' The loop ends only by returning a table or by throwing. The retry cases below repeat
        ' at most three times, with no pause.
        Dim tentativas As Integer = 0
        Do
            Try
                _ObterRelacaoFatura = New ObterRelacaoFaturaDao

                ' Only this branch uses Tipo, TipoVenda, VerCanceladas and the other filters; the
                ' OSA branch uses just the two dates and sParametro.
                If OSA = False Then

                    relacaoFatura = _ObterRelacaoFatura.ObterRelacaoFatura(Tipo, TipoVenda, VerCanceladas, dInicio, dTFim, nVendedor, Convertida, oQue, sParametro, StatusNFe, NFSe, CVend, GerouAreceberOuCaixa, _Class, CCoi, NCOi, likes, CClifor, naOrdemde)
                Else

                    Dim tmp_tB As New ObterRelacaoTMP_DOSDao
                    Dim pP2 As New DataTable

                    'se for essa a busca, ele é... calmo aí, era para ser CLIENTE, mas tem de buscar pelo nome fantasia!
                    If Val(sParametro) > 0 Then
                        Dim cli As New Cadastro.DAL.ObterRelacaoClientesDao
                        pP2 = cli.ObterRelacaoClientes("Select NClifor from CLIFor where CClifor =" & Val(sParametro), "")
                        If pP2.Rows.Count > 0 Then
                            sParametro = pP2.Rows(0).Item("NCLifor").ToString
                        End If
                    End If

                    relacaoFatura = tmp_tB.ObterRelacaoTMP_DOS("", dInicio, dTFim, Nothing, ObterRelacaoTMP_DOSDao.TipoParametro.NomeCliente, sParametro, "", False)
                End If


                If relacaoFatura Is Nothing Then
                    Throw New ObterRelacaoFaturaExceptions
                Else
                    Return relacaoFatura
                End If
            Catch ex As ObterRelacaoFaturaExceptions
                Throw
            Catch ex As Exception
                ' These two HResult values, and any message containing "Referência", restart
                ' the whole query with the same arguments, up to three times. If sParametro was
                ' already replaced above, it now holds the name.
                tentativas += 1
                ' Failures one to three leave the count at 1 to 3 and may retry. A fourth failure
                ' makes it 4 and throws, so there are at most four attempts.
                If tentativas > 3 Then
                    Throw New ObterRelacaoFaturaExceptions(ex.Message)
                End If
                If ex.HResult = -2146233088 Then
                    Continue Do
                End If
                If ex.HResult = -2146233049 Then
                    Continue Do
                End If
                If ex.Message.Trim.Contains("Referência") = True Then
                    Continue Do
                End If

                ' Any other exception ends the loop on its first occurrence, and only its message
                ' is kept.
                Throw New ObterRelacaoFaturaExceptions(ex.Message)
            Finally
                ' Finally also runs before each Continue Do, so every retry starts with a new DAO
                ' created at the top of the loop.
                _ObterRelacaoFatura = Nothing
            End Try
        Loop
    End Function


End Class
