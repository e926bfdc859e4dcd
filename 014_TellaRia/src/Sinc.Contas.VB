Imports GENERIC.BLL
Imports Loguin.Entidades
Imports Financeiro.BLL
Imports System.Net
Imports System.Net.WebRequestMethods
Imports Key.BLL
Imports Key.Entidades
Imports RestSharp
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Web.UI.WebControls
Imports System.Web.ModelBinding
Imports pix_payload_generator.net
Imports QRCoder
Imports System.Drawing.Imaging
Imports Wait.BLL
Imports GENERIC.BLL.Log
Imports Key.LOG
Imports System.Net.Http.Headers
Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar

Partial Public Class Sinc
    Public Async Function AtualizarContasAReceber(Optional dtDadosAtualizar As DataTable = Nothing) As Task

        ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12


        Try


            If temInternet = False Then
                Dim bolretInter = Await CheckForInternetConnectionAsync()
                If bolretInter = False Then
                    retorno = False
                    GoTo FimdoProcessoNaoTemInternet
                End If

            End If
            For Each ddr As DataRow In dtDadosAtualizar.Rows
                '1º VERIFICAR SE JA TEM BUBBLE id no ARECEBER CASO CONTRARIO PEGA NO SERVIDOR
                Dim os_Bubble As String = ""
                If CInt(ddr("id_areceber").ToString()) > 0 Then
                    Dim ex_ As Exception
                    Try
                        If ddr("_idBuuble") IsNot Nothing Then
                            If ddr("_idBuuble").ToString() IsNot Nothing Then
                                os_Bubble = ddr("_idBuuble").ToString().Trim()
                            End If
                        End If

                    Catch ex As Exception
                        ex_ = ex
                    End Try

                    If os_Bubble = "" Then
                        '2 - CONSULTAR NO BUBBLE


                        Dim _id_ As String = ""
                        Dim id_pontuario As String = ""
                        Dim documento As String = ""
                        Dim ex__ As Exception
                        Try
                            _id_ = ddr("_idBuuble")
                            os_Bubble = _id_

                        Catch ex As Exception
                            ex__ = ex
                        End Try
                        Try
                            id_pontuario = ddr("id_areceber")
                        Catch ex As Exception
                            ex__ = ex
                        End Try
                        Try
                            documento = ddr("documento")
                        Catch ex As Exception
                            ex__ = ex
                        End Try

                        If id_pontuario > 0 Then documento = ""

                        Await ConsultaAreceber_PorID_e_EMPRESA(id_pontuario, "", _id_, False)
                        Dim id_bubble As String = ""
                        Dim ex_xpt As Exception
                        Try

                            id_bubble = desSerealizaAreceber.response.results(0)._id
                        Catch ex As Exception
                            ex_xpt = ex
                        End Try
                        If id_bubble.Trim = "" And documento.Trim <> "" Then
                            Await ConsultaAreceber_PorID_e_EMPRESA(0, documento, _id_, False)
                        End If
                        If retorno = True Then
                            Dim ex___ As Exception
                            Try

                                id_bubble = desSerealizaAreceber.response.results(0)._id
                            Catch ex As Exception
                                ex___ = ex
                            End Try
                            If id_bubble.Trim <> "" Then
                                os_Bubble = desSerealizaAreceber.response.results(0)._id
                            Else
                                Await ConsultaAreceber_PorID_e_EMPRESA(0, documento, _id_, False)

                                os_Bubble = desSerealizaAreceber.response.results(0)._id
                            End If
                        End If

                    End If

                    'NÃO EXISTE O OBJETO NO BUBBLE
                    If os_Bubble.Trim = "" Then
                        GoTo novaTratativa
                    End If
                    Dim Versao As String = ""
                    If Sinc.versaoTeste = True Then
                        Versao = "version-test"
                    End If

                    Dim options = New RestClientOptions(My.Settings.Url_app) With {
                       .MaxTimeout = -1
                   }
                    Dim client = New RestClient(options)
                    Dim request = New RestRequest(My.Settings.Url_app & Versao & "/api/1.1/obj/areceber_erp/" & os_Bubble, Method.Patch)

                    request.AddHeader("Authorization", "Bearer " & My.Settings.ApiKey)
                    request.AlwaysMultipartFormData = True

                    Try
                        Dim dtstr As String = ddr("emissao").ToString()
                        Dim emissao As DateTime = CDate(Left(dtstr, 10))
                        Dim EMissaostring = emissao.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                        EMissaostring = EMissaostring.Replace("12:00:00 AM", "23:58")
                        request.AddParameter("emissao", EMissaostring, True)
                    Catch ex As Exception

                    End Try
                    Try
                        Dim dtstr As String = ddr("vencimento").ToString()
                        Dim vencimento As DateTime = CDate(Left(dtstr, 10))
                        Dim VEncimeentostring = vencimento.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                        VEncimeentostring = VEncimeentostring.Replace("12:00:00 AM", "23:58")
                        request.AddParameter("vencimento", VEncimeentostring, True)
                    Catch ex As Exception

                    End Try

                    Try

                        request.AddParameter("saldo", ddr("saldo").ToString().Replace(",", "."), True)

                    Catch ex As Exception
                    End Try
                    Try
                        request.AddParameter("valor", ddr("valor").ToString().Replace(",", "."), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("codigo_cliente", ddr("codigo_cliente").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("nome_cliente", ddr("nome_cliente").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("codigo_contagerencial", ddr("codigo_contagerencial").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("descricao_contagerencial", LTrim(RTrim(ddr("descricao_contagerencial").ToString())), True)

                    Catch ex As Exception

                    End Try

                    Try

                        request.AddParameter("documento", ddr("documento").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("id_areceber", ddr("id_areceber").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("nosso_numero", ddr("nosso_numero").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("observacao", ddr("observacao").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try
                        request.AddParameter("segundavia_boletocloud_key", ddr("segundavia_boletocloud_key").ToString(), True)

                    Catch ex As Exception
                    End Try
                    Try

                        request.AddParameter("tipo_doc", ddr("tipo_doc").ToString(), True)

                    Catch ex As Exception
                    End Try
                    Try

                        request.AddParameter("sinc_no_servidor", ddr("sinc_no_servidor").ToString(), True)

                    Catch ex As Exception
                    End Try

                    Try

                        request.AddParameter("sinc", ddr("sinc").ToString(), True)

                    Catch ex As Exception
                    End Try


                    Dim response As RestResponse = Await client.ExecuteAsync(request)
                    Await TestCorrect()
                End If
            Next
novaTratativa:


        Catch ex As Exception
            _log = New KeyLog


            Wait.BLL.Wait.Close()


            Dim Titulo As String = "Erros AtualizarContasAReceber SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(System.DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\SINCAPP\LOG\", msgLog, Titulo)

            _log = Nothing

        End Try
        tonomeiodeumaconversacombubble = False

FimdoProcessoNaoTemInternet:

    End Function

End Class
