Imports GENERIC.BLL

Partial Public Class Sinc

#Region "SINC_CORRIGINDO_COM BUBLE"

    Async Sub SaldosContas()

        '--------roda a funcao para pegar os saldos
        tonomeiodeumaconversacombubble = True

        Dim saldoinicial As String = "0"
        Dim SOMADEDEBITO As String = "0"
        Dim SOMADECREDITO As String = "0"

        Await ObtemContas_BubbleAsync()

        Await TestCorrect()

        Dim dsGeral As New DataSet

        Try

            Dim dtConsulta As DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from Bco")

            If dtConsulta.Rows.Count > 0 Then

                For Each row As DataRow In dtConsulta.Rows
                    Await TestCorrect()

                    Dim conta As String = ""

                    saldoinicial = "0"
                    SOMADEDEBITO = "0"
                    SOMADECREDITO = "0"

                    conta = row.Item("CCor").ToString + "-" + row.Item("digCC").ToString

                    Dim conexao As Integer = Val(row.Item("CBco").ToString)
                    Dim obterSaldoReceberPagar As New Financeiro.BLL.ObterSaldoDisponivelGeralBo

                    dsGeral = Await Task(Of DataSet).Run(Function() obterSaldoReceberPagar.ObterSaldoDisponivelGeral(Date.Today, conexao))

                    If Not dsGeral Is Nothing Then
                        If dsGeral.Tables("CX_BANCO") IsNot Nothing Then
                            If dsGeral.Tables("CX_BANCO").Rows.Count > 0 Then
                                saldoinicial = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.isNumero(dsGeral.Tables("CX_BANCO").Rows(0).Item("SaldoBanco").ToString)
                            End If
                        End If
                        If dsGeral.Tables("CX_BANCO_PD") IsNot Nothing Then
                            If dsGeral.Tables("CX_BANCO_PD").Rows.Count > 0 Then
                                SOMADEDEBITO = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.isNumero(dsGeral.Tables("CX_BANCO_PD").Rows(0).Item("SomaDeDebito").ToString)
                            End If
                        End If
                        If dsGeral.Tables("CX_BANCO_PR") IsNot Nothing Then
                            If dsGeral.Tables("CX_BANCO_PR").Rows.Count > 0 Then
                                SOMADECREDITO = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.isNumero(dsGeral.Tables("CX_BANCO_PR").Rows(0).Item("SomaDeCredito").ToString)
                            End If
                        End If
                    End If

                    obterSaldoReceberPagar = Nothing

                    If (CDbl(saldoinicial) > 0) OrElse (CDbl(SOMADECREDITO) > 0) OrElse CDbl(SOMADEDEBITO) > 0 Then
                        'atualizar saldos no bubble

                        For Each item In deSerealizaContas.response.results

                            Dim _idbubble As String = ""
                            Dim contabubble As String = ""


                            _idbubble = item._id
                            contabubble = item.conta
                            If contabubble.Trim = conta.Trim Then

                                saldoinicial = saldoinicial.Replace(",", ".")
                                SOMADEDEBITO = SOMADEDEBITO.Replace(",", ".")
                                SOMADECREDITO = SOMADECREDITO.Replace(",", ".")

                                Atualizo_SALDO_ContaAssinc(_idbubble, saldoinicial, SOMADEDEBITO, SOMADECREDITO)


                            End If
                        Next


                    End If

                Next

            End If

            Await TestCorrect()

        Catch ex As Exception

            Try
                _log = New Key.LOG.KeyLog
                Wait.BLL.Wait.Close()
                Dim tituloX As String = "Erros SaldosGeral SINC"

                msgLog = "Erro no processo " + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(Date.Now, DateFormat.GeneralDate)

                _log.Log("C:\JOIN\LOG\", msgLog, tituloX)
                _log = Nothing
            Catch ex2 As Exception
                Try
                    _log = New Key.LOG.KeyLog
                    Wait.BLL.Wait.Close()
                    Dim tituloX As String = "Erros SaldosGeral SINC"

                    msgLog = "Erro no processo " + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(Date.Now, DateFormat.GeneralDate)

                    _log.Log("C:\JOIN\LOG\", msgLog, tituloX)
                Catch
                End Try
                _log = Nothing
            End Try

        End Try

        tonomeiodeumaconversacombubble = False

    End Sub
#End Region


    Async Function AdicionaApagarSINC(consulta As String, Optional consultarepegarid As Boolean = False, Optional DOC As String = "", Optional NF As String = "", Optional _idBuuble As String = "") As Task(Of Boolean)

        retorno = False
        tonomeiodeumaconversacombubble = True

        Try

            Dim documento As String = ""

            Dim dt As DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from APAGAR where DOC ='" & Replace(DOC, "'", "''") & "'")

            If dt.Rows.Count > 0 Then

                'existe no APAGAR do nosso banco de dados
                idDoApagar = dt.Rows(0)("id")
                documento = dt.Rows(0)("doc").ToString

            Else

                'adicionar
                _AlteracaoGenericaBo = New AlterarporQueryBo

                Dim TF As Boolean = Await _AlteracaoGenericaBo.AlterarporQueryAsync(consulta)

                If TF Then

                    retorno = True
                    Dim dt2 As DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from APAGAR where DOC ='" & Replace(DOC, "'", "''") & "'")

                    If dt2.Rows.Count > 0 Then

                        'existe no APAGAR do nosso banco de dados
                        idDoApagar = dt2.Rows(0)("id")
                        documento = dt2.Rows(0)("doc")
                    Else
                        Exit Try
                    End If

                Else
                    Exit Try
                End If

            End If

            Dim dt_Sinc As New DataTable
            dt_Sinc.Columns.Add("id_areceber", GetType(Integer))
            dt_Sinc.Columns.Add("sinc_no_servidor", GetType(Boolean))
            dt_Sinc.Columns.Add("_idBuuble", GetType(String))
            dt_Sinc.Columns.Add("documento", GetType(String))

            dt_Sinc.Rows.Add(idDoApagar, False, _idBuuble, documento)

            Await AtualizarContasAPagar(dt_Sinc)

        Catch ex As Exception

            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim tituloX As String = "Erros AdicionaApagarSINC SINC"

            msgLog = "Erro no processo " + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(Date.Now, DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, tituloX)
            _log = Nothing

        End Try

        tonomeiodeumaconversacombubble = False
        Return retorno

    End Function
    Async Function Adiciona_CX_CustoSinc(querie As String) As Task(Of Boolean)

        retorno = False
        tonomeiodeumaconversacombubble = True

        Try

            'adicionar
            _AlteracaoGenericaBo = New AlterarporQueryBo

            Dim TF As Boolean = Await _AlteracaoGenericaBo.AlterarporQueryAsync(querie)

            If TF Then
                retorno = True
            End If


        Catch ex As Exception

            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim tituloX As String = "Erros Adiciona_CX_CustoSinc SINC"

            msgLog = "Erro no processo " + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(Date.Now, DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, tituloX)
            _log = Nothing

        End Try

        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function


End Class
