' Runs one heavy two-way synchronization between the local database, queried with Access SQL
' functions such as iif, IsDate and Format, and a MySQL server plus a remote side reached through
' helper calls. SincronismoPesado pushes unsynchronized products, accounts, client addresses,
' people and financial titles upward, either with MySqlBulkCopy or through the Adiciona_*_BULK
' helpers. It pulls remote people, receivables and payables back as local inserts marked Sinc,
' posts at most one remote paid title into caixa, cofre or banco, and then recalculates balances.
' State passes between steps through class fields that the helpers set and the code reads right
' after each await: retornoBulk, sreponsea, retorno, resultSDataset and the deserialized results.
' The sinc_* flags pick which sections run, and the two forcarBaixa flags jump straight to a
' single fetch and return.
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports Extencoes_Solar.Solar.Extencao
Imports Key.Entidades
Imports Newtonsoft
Imports QRCoder
Imports RestSharp
Imports System.Net.Http.Headers
Imports Unimake.Extensions
Imports GENERIC.BLL
Imports Key.Entidades.Bubble
Imports Key.LOG
Imports Wait.BLL
Imports Unimake.Utils
Imports MySql.Data
Imports MySqlConnector


Partial Public Class Sinc

    ''' <summary>
    ''' Returns True only when control reaches the end of the outer Try, or when a forced baixa flag
    ''' short-circuits. Every Exit Function path returns the implicit False. Sections run in a fixed
    ''' order: products, accounts, client addresses, people, receivables and received, pull of
    ''' receivables, payables, posting of one paid title, paid, pull of payables, balances. Labels
    ''' and GoTo drive both the batch retry loops and the jumps between sections.
    ''' </summary>
    Public Async Function SincronismoPesado() As Task(Of Boolean)

        ' Cleared at entry so the MySQL warning text gathered by the bulk sections belongs to this
        ' run. Each later warning log repeats everything appended so far, not just its own
        ' section.
        retornostrErroMysql = ""

        ' Stays False through any early exit. Only the forced-baixa returns and the last statement
        ' of the Try set it True.
        Dim retornoSincronismoinicial As Boolean = False

        ' Every section and label sits inside this one Try, so the GoTo jumps stay within the
        ' block. An exception that a section does not catch ends the whole run at the Catch below.
        Try
            '###############################################################################################################################################################################################################################################################################
            '| baixando APAGAR   Bubble -->Sql
            '###############################################################################################################################################################################################################################################################################
            If forcarBaixaApagarInterno Then
                GoTo abrirApagar
            End If
            ' Same shortcut for receivables: jumps to abrir, where the receivables fetch runs and
            ' the call returns True. It is checked after the payables flag, so with both flags set
            ' only payables are handled in this call.
            If forcarBaixaAReceberInterno Then
                GoTo abrir
            End If

            ' When temInternet is set, the probe is skipped. Otherwise the connection is checked
            ' with Unimake's HasInternetConnection, and a failed check ends the run with False
            ' before any data moves.
            If temInternet Then

            Else
                Dim temConexao As Boolean = Unimake.Net.Utility.HasInternetConnection(3)
                If temConexao Then
                Else
                    retorno = False
                    Exit Function
                End If
            End If

            ' Products are uploaded only when sinc_vendas is set; each later section checks its
            ' own flag.
            If sinc_vendas = True Then

                '' se o lock for true o produto fica inativo no bubble
                Carregaprodutos = New DataTable()
                ' The WHERE keeps rows with SINC, NHabil and Lock all false, so the ativo column
                ' sent is always false. iif(x <> '', x, '') turns Null text into an empty string,
                ' because a Null comparison counts as false. The empresa column is the logged-in
                ' CGC after PegaNUmerodeumaString. Column order must match the MySQL produto
                ' table, since the bulk copy below sets no column mappings.
                Dim sqlProduto As String = "SELECT  Cprod as codigo,iif(Nprod <> '',NProd,'')  as descricao,'" & PegaNUmerodeumaString(DadosEmpresaLogada.CGC.Trim) & "' as empresa , Fisico as estoque_fisico,Fiscal as estoque_fiscal,  iif(NCM <> '',NCM,'') as ncm_, iif(Original <>'',Original,'') as original_, [Lock] as ativo,Venda as preco_venda,iif(ref<>'',Ref,'') as referencia from PRODUTO  where SINC =false And NHabil=false And Lock=false order by PRODUTO.cprod ASC"

                Carregaprodutos = Await CarregaProdutosNaoSinc(sqlProduto)


                ' An empty result skips the connection entirely: nothing is marked, and
                ' retornoBulk keeps whatever value it already had.
                If Carregaprodutos.Rows.Count > 0 Then

                    '###################################################################################################################################################################################################
                    '| Incluir Produto INFORMACOES DA EMPRESA(  )
                    '###################################################################################################################################################################################################

                    Try
                        ' A fresh connection is built for each section. AllowLoadLocalInfile=True
                        ' is required because MySqlBulkCopy streams rows with LOAD DATA LOCAL
                        ' INFILE; without it the write fails and the inner Catch ends the run.
                        Dim ConexaoComServidorMysql As New MySqlConnection("server=" & ipservidorMYSQL & ";Port=" & portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;AllowLoadLocalInfile=True;connection timeout=" & tempoparaEsperarConexaoMysql)
                        Try
                            Await ConexaoComServidorMysql.OpenAsync

                            ' With no ColumnMappings, MySqlBulkCopy maps source columns to
                            ' destination columns by ordinal. Changing an alias in the SELECT has
                            ' no effect, but reordering its columns changes where the values land.
                            Dim dtBulkuser = New MySqlBulkCopy(ConexaoComServidorMysql)


                            dtBulkuser.DestinationTableName = "produto"

                            ' A non-empty Warnings list does not throw. The code treats it as a
                            ' soft failure and still goes on to mark the batch.
                            Dim retornoprodutos = Await dtBulkuser.WriteToServerAsync(Carregaprodutos)

                            ' The warnings are appended to retornostrErroMysql and logged together
                            ' with strResponse, the user name and the time. retornoBulk becomes
                            ' False, but the run continues to the next section.
                            If retornoprodutos.Warnings.Count <> 0 Then
                                retornostrErroMysql &= "Atenção tabela produto Insert MYSQL : " & retornoprodutos.Warnings.ToString & vbCrLf
                                _log = New Key.LOG.KeyLog
                                Wait.BLL.Wait.Close()
                                Dim logRetorno As String = "Erros SincronismoPesadoPRODUTO SINC"
                                msgLog = "Erro no processo " & vbCrLf & "" & strResponse & "" & vbCrLf & vbCrLf & "" & retornostrErroMysql & "" & vbCrLf & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & ""
                                ' Logs go to the fixed folder C:\JOIN\LOG\, with a title naming
                                ' the section that raised the warning.
                                _log.Log("C:\JOIN\LOG\", msgLog, logRetorno)
                                _log = Nothing

                                retornoBulk = False

                            End If

                            ' retornoBulk is a shared flag. Here it reports only the product
                            ' upload, and the next section that sets it overwrites it.
                            If retornoprodutos.Warnings.Count = 0 Then
                                retornoBulk = True
                            End If
                            ' This runs after the bulk write whatever the warning count, so rows
                            ' that came back with warnings are still marked as sent and are not
                            ' offered again. Only the rows written are marked.
                            Dim atualizasinc As Boolean = MarcaEnviadosSINC("Produto", "Cprod", Carregaprodutos, "codigo")

                            ConexaoComServidorMysql.Close()
                        Catch ex As Exception
                            ' Any failure while opening, writing or marking sets
                            ' tosemConexaoComServidorMysql and leaves through Exit Function. Later
                            ' sections and the balances do not run, and the call returns False.
                            tosemConexaoComServidorMysql = True
                            retorno = False
                            Exit Function
                        End Try

                    Catch Err As Exception
                        ' The outer Catch also covers the MySqlConnection constructor, which
                        ' parses the connection string, with the same outcome as the inner one.
                        tosemConexaoComServidorMysql = True
                        retorno = False
                        Exit Function

                    End Try

                End If
            End If

            ' TestCorrect runs between the product and account sections whether or not any product
            ' was sent.
            Await TestCorrect()

            '################################################################################################################################################################################################################
            '| Incluir PLANO DE CONTAS
            '################################################################################################################################################################################################################

            If sinc_pessoas = True Then

                CarregaPlanodeContas = New DataTable()
                ' Accounts, client addresses and people are all gated by sinc_pessoas. Only code,
                ' name and natu are sent, plus the empresa column, and this order must match
                ' plano_de_contas for the positional bulk copy.
                Dim sql As String = "SELECT  cconta, nconta,natu,'" & PegaNUmerodeumaString(DadosEmpresaLogada.CGC.Trim) & "' as empresa from CX_CONTA  where SINC =false order by cx_conta.cconta ASC"

                CarregaPlanodeContas = Await CarregaPlanodeContasNaoSinc(sql)


                If CarregaPlanodeContas.Rows.Count > 0 Then

                    Try
                        Dim ConexaoComServidorMysql As New MySqlConnection("server=" & ipservidorMYSQL & ";Port=" & portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;AllowLoadLocalInfile=True;connection timeout=" & tempoparaEsperarConexaoMysql)
                        Try
                            Await ConexaoComServidorMysql.OpenAsync

                            Dim dtBulkuser = New MySqlBulkCopy(ConexaoComServidorMysql)


                            dtBulkuser.DestinationTableName = "plano_de_contas"


                            Dim retornoplano_de_contas = Await dtBulkuser.WriteToServerAsync(CarregaPlanodeContas)

                            If retornoplano_de_contas.Warnings.Count <> 0 Then
                                retornostrErroMysql &= "Atenção tabela plano de contas Insert MYSQL : " & retornoplano_de_contas.Warnings.ToString & vbCrLf
                                _log = New Key.LOG.KeyLog
                                Wait.BLL.Wait.Close()
                                Dim logRetorno As String = "Erros SincronismoPesadoPLANODECONTAS SINC"
                                msgLog = "Erro no processo " & vbCrLf & "" & strResponse & "" & vbCrLf & vbCrLf & "" & retornostrErroMysql & "" & vbCrLf & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & ""
                                _log.Log("C:\JOIN\LOG\", msgLog, logRetorno)
                                _log = Nothing

                                retornoBulk = False

                            End If
                            If retornoplano_de_contas.Warnings.Count = 0 Then
                                retornoBulk = True
                            End If
                            ' Marks CX_CONTA rows by CConta, using the cconta column of the batch.
                            ' As with products, this runs even when the write returned warnings.
                            Dim atualizasinc As Boolean = MarcaEnviadosSINC("CX_CONTA", "CConta", CarregaPlanodeContas, "cconta")

                            ConexaoComServidorMysql.Close()
                        Catch ex As Exception
                            tosemConexaoComServidorMysql = True
                            retorno = False
                            Exit Function
                        End Try

                    Catch Err As Exception
                        tosemConexaoComServidorMysql = True
                        retorno = False
                        Exit Function

                    End Try

                End If
            End If
            '################################################################################################################################################################################################################
            '| Incluir CLI
            '################################################################################################################################################################################################################
            If sinc_pessoas = True Then

' Loop head: each pass loads up to 200 pending CLI_LOCAL rows. The loop ends only when the query
' returns nothing, so the rows sent in one pass must have left SINC=false before the next query.
incluirCLI_LOCAL:
                Carregaenderecos_cliente = New DataTable()
                ' CarregaProdutosNaoSinc serves here as a generic loader. Unlike products,
                ' accounts and people, this section fills the empresa column with
                ' oIDdaEmpresaBubble. Ordering by clocal keeps the TOP 200 window the same between
                ' retries.
                Carregaenderecos_cliente = Await CarregaProdutosNaoSinc("SELECT TOP 200  cclifor,'" & oIDdaEmpresaBubble & "' as empresa , clocal,[End] as logradouro_local, cid as cidade_local, bair as bairro_local, cep as cep_local,  uf as uf_local, ie as ie_local, nlocal as nome_local from CLI_LOCAL  where SINC =false order by clocal ASC ")
                If Carregaenderecos_cliente.Rows.Count > 0 Then

                    ' The helper reports through the shared retornoBulk and sreponsea fields,
                    ' which are read right after the await.
                    Await Adiciona_CLI_LOCAL_BULK(Carregaenderecos_cliente)

                    ' True means the batch went through, so the loop fetches the next 200. On
                    ' False, a response with null content, or content containing the text error,
                    ' stops the whole run with False. Any other failure, including no response at
                    ' all, calls TestCorrect and retries the same batch. There is no attempt
                    ' counter.
                    If retornoBulk = True Then
                        GoTo incluirCLI_LOCAL
                    Else
                        If Not sreponsea Is Nothing Then


                            If sreponsea.Content Is Nothing Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If


                            If sreponsea.Content.Trim.Contains("error") Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If
                            Await TestCorrect()
                            GoTo incluirCLI_LOCAL
                        End If
                        Await TestCorrect()
                        GoTo incluirCLI_LOCAL
                    End If

                Else
                    ' Nothing pending: TestCorrect still runs once before the people section.
                    Await TestCorrect()
                End If


            End If
            '#######################################################################################################################################################################################################################################################################################
            '|   incluirPESSOAS  baixando todas as clifor do( visual para mysql  )
            '#######################################################################################################################################################################################################################################################################################
            If sinc_pessoas = True Then


                Carregapessoas = New DataTable()
                ' comanda grande access a conta contábil desnecessário para os outros ERPS
                Carregapessoas = Await CarregaPessoasNaoSinc("SELECT cclifor,iif(bair <> '', bair, '')  as bairro,iif(cid <> '',cid,'') as cidade, iif(cpf <> '', iif(CPF <> '',CPF,''),iif(CGC<>'',CGC,'')) as cpf_cnpj,  iif([end] <> '',[end],'') as endereco,iif(fant <> '', fant,'') as fant , iif(fone1<> '',fone1,'') as fone1 , iif(fone2 <> '',fone2,'') as fone2,iif(fone3 <> '',fone3,'') as fone3, iif(ie <>'',ie,'') as ie , iif(rg<>'',rg,'') as rg, iif(nclifor<>'',nclifor,'') as nclifor, iif(uf<>'',uf,'') as uf,'" & PegaNUmerodeumaString(DadosEmpresaLogada.CGC.Trim) & "' as empresa  from Clifor  where SINC =false ORDER BY CLIFOR.CCLIFOR ASC")


                If Carregapessoas.Rows.Count > 0 Then

                    '###################################################################################################################################################################################################
                    '| Incluir ClI INFORMACOES DAS BASES  (  )
                    '###################################################################################################################################################################################################

                    Try
                        Dim ConexaoComServidorMysql As New MySqlConnection("server=" & ipservidorMYSQL & ";Port=" & portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;AllowLoadLocalInfile=True;connection timeout=" & tempoparaEsperarConexaoMysql)


                        Try


                            Await ConexaoComServidorMysql.OpenAsync

                            Dim dtBulkuser = New MySqlBulkCopy(ConexaoComServidorMysql)

                            dtBulkuser.DestinationTableName = "pessoas"

                            ' Same positional bulk pattern as products, writing to the MySQL
                            ' pessoas table.
                            Dim retornoPessoas = Await dtBulkuser.WriteToServerAsync(Carregapessoas)

                            If retornoPessoas.Warnings.Count <> 0 Then
                                retornostrErroMysql &= "Atenção tabela pessoas Insert MYSQL : " & retornoPessoas.Warnings.ToString & vbCrLf

                                _log = New Key.LOG.KeyLog
                                Wait.BLL.Wait.Close()
                                Dim logRetorno As String = "Erros SincronismoPesado SINC"
                                msgLog = "Erro no processo " & vbCrLf & "" & strResponse & "" & vbCrLf & vbCrLf & "" & retornostrErroMysql & "" & vbCrLf & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & ""
                                _log.Log("C:\JOIN\LOG\", msgLog, logRetorno)
                                _log = Nothing
                                retornoBulk = False

                            End If
                            If retornoPessoas.Warnings.Count = 0 Then
                                retornoBulk = True
                            End If

                            ' All rows of the batch are marked in CLifor by cclifor after the
                            ' write, whether or not there were warnings.
                            Dim atualizasinc As Boolean = MarcaEnviadosSINC("CLifor", "cclifor", Carregapessoas, "cclifor")

                            ConexaoComServidorMysql.Close()

                        Catch ex As Exception
                            tosemConexaoComServidorMysql = True
                            retorno = False
                            Exit Function
                        End Try

                    Catch Err As Exception
                        tosemConexaoComServidorMysql = True
                        retorno = False
                        Exit Function
                    End Try


                End If
                ' The download of remote people runs even when nothing was uploaded, because it
                ' sits outside the row-count check. The call sets retorno, desSerealizaPessoas and
                ' resultSDataset, which the next lines read.
                Await ConsultaPessoas_ACADASTRAR_PorID_DA_EMPRESA()

                If Me.retorno = True Then


                    ' The deserialized results only decide whether the loop runs. The rows come
                    ' from the second table of resultSDataset, copied with ToTable so the loop
                    ' works on its own table.
                    If desSerealizaPessoas.response.results Is Nothing Then
                    Else
                        If desSerealizaPessoas.response.results.Count > 0 Then

                            Dim DtvComandas = New DataView(resultSDataset.Tables(1))
                            Dim dtComandas = DtvComandas.ToTable


                            For Each caixasbubble As DataRow In dtComandas.Rows

                                Dim bairro As String = ""
                                Dim cidade As String = ""
                                Dim end1 As String = ""
                                Dim uf As String = ""
                                Dim cep As String = ""
                                Dim cep_local As String = ""
                                Dim numero As String = ""

                                ' Address cleanup is best effort. Any exception in this block
                                ' keeps the fields assigned up to that point, and the row is still
                                ' inserted.
                                Try
                                    bairro = caixasbubble("bairro").ToString.Trim
                                    cidade = RTrim(LTrim(caixasbubble("cidade").ToString.Trim))
                                    end1 = caixasbubble("endereco").ToString.Trim
                                    uf = RTrim(LTrim(caixasbubble("uf").ToString.Trim))

                                    end1.Replace("    ", "")

                                    numero = numero.Replace("    ", " ")
                                    numero = numero.Replace("  ", " ")
                                    numero = numero.Replace("   ", " ")


                                    ' cep and cep_local come from the parts that
                                    ' PegarParteDeUmaStringNADA returns for the separators -- and
                                    ' -, with dashes, spaces and dots stripped.
                                    Dim primeiraparteendereco As String = PegarParteDeUmaStringNADA(numero, "--")
                                    cep = primeiraparteendereco.Replace("-", "").Replace(" ", "").Replace(".", "").Replace("-", "")

                                    Dim segundaparteendereco As String = PegarParteDeUmaStringNADA(numero, "-")
                                    cep_local = segundaparteendereco.Replace("-", "").Replace(" ", "").Replace(".", "").Replace("-", "")
                                    ' A second part containing - -- is treated as having no
                                    ' cep_local.
                                    If segundaparteendereco.Contains("- --") Then
                                        cep_local = ""
                                    End If

                                    Try
                                        ' Removes both parts from the address. String.Replace
                                        ' throws on an empty search string, so when the first part
                                        ' is empty the first two attempts throw ArgumentException
                                        ' and only the second part is removed. If every attempt
                                        ' fails, end1 is left as it was.
                                        end1 = end1.Replace(primeiraparteendereco, "").Replace(segundaparteendereco, "")

                                    Catch ex As Exception
                                        Try
                                            end1 = end1.Replace(primeiraparteendereco, "")

                                        Catch ex2 As Exception
                                            Try
                                                end1 = end1.Replace(segundaparteendereco, "")

                                            Catch ex3 As Exception
                                            End Try

                                        End Try

                                    End Try
                                    ' Dashes become spaces and double spaces are collapsed once. A
                                    ' non-empty cep_local is appended after a comma: Rua A with
                                    ' cep_local 12 gives Rua A,12.
                                    end1 = end1.Replace("-", " ")
                                    end1 = end1.Replace("  ", " ")
                                    If cep_local <> "" Then
                                        end1 &= "," & cep_local
                                    End If

                                Catch ex As Exception


                                End Try

                                Dim ncliforcpfoucnpjBUBBLE As String = caixasbubble("nclifor").ToString.Trim
                                Dim nclifornomeBUBBLE As String = caixasbubble("fant").ToString.Trim
                                ' The defaults describe a natural person client (F, CLI). A
                                ' 14-digit document switches both to J and FOR below.
                                Dim tipoBUBBLE As String = "CLI"
                                Dim pessoaBUBBLE As String = "F"
                                Dim cpfcnpjBUBBLE As String = ""
                                Dim ieBUBBLE As String = ""
                                Dim rgBUBBLE As String = ""
                                Dim foneBUBBLE As String = ""
                                Dim fone2BUBBLE As String = ""
                                Dim cpfBUBBLE As String = ""
                                Dim cgcBUBBLE As String = ""


                                Try
                                    cpfcnpjBUBBLE = caixasbubble("cpf_cnpj").ToString.Trim
                                Catch ex As Exception
                                End Try

                                ' Dots, dashes, slashes and spaces are stripped before counting.
                                ' 12.345.678/0001-90 becomes 14 digits and is kept as cgc with J
                                ' and FOR; 123.456.789-09 becomes 11 and is kept as cpf. Any other
                                ' length leaves both empty.
                                If cpfcnpjBUBBLE.Replace(".", "").Replace("-", "").Replace("/", "").Replace(" ", "").Length = 14 Then
                                    cgcBUBBLE = cpfcnpjBUBBLE.Replace(".", "").Replace("-", "").Replace("/", "").Replace(" ", "")
                                    pessoaBUBBLE = "J"
                                    tipoBUBBLE = "FOR"
                                End If
                                If cpfcnpjBUBBLE.Replace(".", "").Replace("-", "").Replace("/", "").Replace(" ", "").Length = 11 Then
                                    cpfBUBBLE = cpfcnpjBUBBLE.Replace(".", "").Replace("-", "").Replace("/", "").Replace(" ", "")
                                End If
                                ' A document that fails its check digits is blanked, but pessoa
                                ' and tipo keep the values set from its length.
                                If cgcBUBBLE <> "" AndAlso ValidaCNPJ(cgcBUBBLE) = False Then
                                    cgcBUBBLE = ""
                                End If
                                If cpfBUBBLE <> "" AndAlso validaCPF(cpfBUBBLE) = False Then
                                    cpfBUBBLE = ""

                                End If

                                ' Each optional column is read in its own Try, so a missing column
                                ' leaves only that field empty.
                                Try
                                    ieBUBBLE = caixasbubble("ie").ToString.Trim
                                Catch ex As Exception
                                End Try

                                Try
                                    rgBUBBLE = caixasbubble("rg").ToString.Trim

                                Catch ex As Exception
                                End Try
                                Try
                                    foneBUBBLE = caixasbubble("fone1").ToString.Trim

                                Catch ex As Exception
                                End Try
                                Try
                                    fone2BUBBLE = caixasbubble("fone2").ToString.Trim

                                Catch ex As Exception
                                End Try

                                Dim _ID As String = caixasbubble("_id").ToString.Trim
                                ' The next code is Max(CCliFor)+1, read again for every row, so
                                ' each insert sees the code taken by the previous one. For
                                ' example, a max of 57 gives 58, then 59 for the following row.
                                Dim MaxdCli As Integer = 0
                                ' pega o próximo N° de clifor
                                Dim _ConsultaGenericaBo As New ConsultaGenericaBo
                                Dim dtMaxDocCli As DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync("SELECT Max(CLIFOR.CCliFor) + 1 AS MaxdCli FROM CLIFOR")
                                If dtMaxDocCli.Rows.Count > 0 Then MaxdCli = dtMaxDocCli.Rows(0)("MaxdCli")
                                Dim Ccid As String = ""
                                _ConsultaGenericaBo = New ConsultaGenericaBo
                                ' Ccid is found by an exact UF and city name match in CLI_IBGE,
                                ' with quotes doubled. No match leaves it empty, and the insert
                                ' stores it in the ncid column.
                                dtMaxDocCli = Await _ConsultaGenericaBo.ConsultaGenericaAsync("SELECT CLI_IBGE.NUF, CLI_IBGE.NCid, CLI_IBGE.CCid FROM CLI_IBGE WHERE CLI_IBGE.NUF='" & uf.Replace("'", "''") & "' AND CLI_IBGE.NCid='" & cidade.Replace("'", "''") & "'")
                                If dtMaxDocCli.Rows.Count > 0 Then Ccid = dtMaxDocCli.Rows(0)("CCid")
                                ' Sinc is written as True so the upload query above does not pick
                                ' this row up on the next run. True concatenates into the SQL as
                                ' the literal True. Quotes are doubled in the text fields, and cgc
                                ' and cpf hold digits only. The remote _ID and the new code are
                                ' passed alongside the SQL to AdicionaPessoaSINC.
                                Await AdicionaPessoaSINC("insert into clifor  (CCliFor,Tipo,Pessoa,nclifor,fant,cgc,cpf,ie,rg,fone1,celu,[end],cid,bair,cep,uf,ncid,cpais,npais,Sinc)  values (" & MaxdCli & ",'" & tipoBUBBLE & "','" & pessoaBUBBLE & "','" & ncliforcpfoucnpjBUBBLE.Replace("'", "''") & "','" & nclifornomeBUBBLE.Replace("'", "''") & "','" & cgcBUBBLE & "','" & cpfBUBBLE & "','" & ieBUBBLE.Replace("'", "''") & "','" & rgBUBBLE.Replace("'", "''") & "','" & foneBUBBLE.Replace("'", "''") & "','" & fone2BUBBLE.Replace("'", "''") & "','" & end1.Replace("'", "''") & "','" & cidade.Replace("'", "''") & "','" & bairro.Replace("'", "''") & "','" & cep.Replace("'", "''") & "','" & uf.Replace("'", "''") & "','" & Ccid.Replace("'", "''") & "'," & 1058 & ",'BRASIL'," & True & ")", _ID, MaxdCli)
                            Next
                        End If
                    End If
                End If

            End If


            '################################################################################################################################################################################################################
            '| INCLUIR ARECEBER
            '################################################################################################################################################################################################################
            If sinc_receber_recebidas = True Then
' Batch loop for receivables, with the same protocol as CLI_LOCAL: 200 pending titles per pass, a
' retry on a soft failure, and a stop on an error response.
incluirareceber:
                Carregaareceber = New DataTable()
                ' Only titles with a client, valid due and movement dates and a positive value
                ' qualify; the others stay SINC=false and are never sent. Dates are rendered month
                ' first, followed by the time text 23:58:00. cpf_cnpj_cliente prefers CGC over
                ' CPF, the reverse of the people upload.
                Carregaareceber = Await CarregaContasAReceberNaoSinc("SELECT TOP 200 ARECEBER.CCusto  as ccusto,ARECEBER.TDoc as tipo_doc, ARECEBER.id as id_areceber, ARECEBER.CCliFor AS codigo_cliente, ARECEBER.NCliFor AS nome_cliente, ARECEBER.CConta AS codigo_contagerencial, CX_CONTA.NConta AS descricao_contagerencial,  ARECEBER.Doc AS documento, Format(ARECEBER.DEmis,'mm/dd/yyyy 23:58:00') AS emissao, '" & oIDdaEmpresaBubble & "' as empresa , iif(Clifor.CGC<>'',Clifor.CGC,CLIFOR.CPF) as cpf_cnpj_cliente, ARECEBER.Origem2 AS nosso_numero, ARECEBER.Obs1 AS observacao, ARECEBER.Saldo AS saldo,  ARECEBER.NNumero AS segundavia_boletocloud_key, ARECEBER.valor AS valor,Format( ARECEBER.dvenc,'mm/dd/yyyy 23:58:00') AS vencimento  FROM (ARECEBER LEFT JOIN CX_CONTA ON ARECEBER.CConta = CX_CONTA.CConta) LEFT JOIN CLIFOR ON ARECEBER.CClifor = Clifor.CClifor  where (Areceber.SINC =false and ARECEBER.CClifor > 0 and isdate(ARECEBER.dvenc)=true and isdate(ARECEBER.dmov)=true  and ARECEBER.valor >0) order by Areceber.id ASC")


                If Carregaareceber.Rows.Count > 0 Then

                    Await Adiciona_AReceber_BULK(Carregaareceber)

                    If retornoBulk = True Then
                        GoTo incluirareceber
                    Else
                        If Not sreponsea Is Nothing Then


                            If sreponsea.Content Is Nothing Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If


                            If sreponsea.Content.Trim.Contains("error") Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If
                            Await TestCorrect()
                            GoTo incluirareceber
                        End If
                        Await TestCorrect()
                        GoTo incluirareceber
                    End If

                End If


            End If


            '################################################################################################################################################################################################################
            '| INCLUIR RECEBIDAS
            '################################################################################################################################################################################################################
            If sinc_receber_recebidas = True Then
incluircontasrecebidas:
                Carregarecebidas = New DataTable()
                '  resultados  onde cli linkada já existe , foi setada como cliente e onde o valor , de que tenha valor maior que zero valor 

                Carregarecebidas = Await CarregaContasRecebidasNaoSinc("SELECT TOP 200 CX_RECEBIDAS.CCusto as ccusto,CX_RECEBIDAS.TDoc as tipo_doc, CX_RECEBIDAS.id as id_recebidas, CX_RECEBIDAS.CCliFor AS codigo_cliente, CX_RECEBIDAS.NCliFor AS nome_cliente, CX_RECEBIDAS.CConta AS codigo_contagerencial, CX_CONTA.NConta AS descricao_contagerencial,  CX_RECEBIDAS.Doc AS documento, Format(CX_RECEBIDAS.DMov,'mm/dd/yyyy 23:58:00') AS recebimento, '" & oIDdaEmpresaBubble & "' as empresa , iif(Clifor.CGC<>'',Clifor.CGC,CLIFOR.CPF) as cpf_cnpj_cliente, CX_RECEBIDAS.Origem2 AS aorigem2, CX_RECEBIDAS.Obs1 AS observacao, CX_RECEBIDAS.RECEBIDO as vrecebido,  CX_RECEBIDAS.valor AS valor,Format( CX_RECEBIDAS.dvenc,'mm/dd/yyyy 23:58:00') AS vencimento  FROM (CX_RECEBIDAS LEFT JOIN CX_CONTA ON CX_RECEBIDAS.CConta = CX_CONTA.CConta) LEFT JOIN CLIFOR ON CX_RECEBIDAS.CClifor = Clifor.CClifor  where (CX_RECEBIDAS.SINC =false and CX_RECEBIDAS.CClifor >0 and isdate(CX_RECEBIDAS.dvenc) =true and isdate(CX_RECEBIDAS.dmov) = true  and CX_RECEBIDAS.valor >0) order by CX_RECEBIDAS.id ASC")
                If Carregarecebidas.Rows.Count > 0 Then

                    Await Adiciona_Recebidas_BULK(Carregarecebidas)


                    If retornoBulk = True Then
                        GoTo incluircontasrecebidas
                    Else
                        If Not sreponsea Is Nothing Then


                            If sreponsea.Content Is Nothing Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If


                            If sreponsea.Content.Trim.Contains("error") Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If
                            Await TestCorrect()
                            GoTo incluircontasrecebidas
                        End If
                        Await TestCorrect()
                        GoTo incluircontasrecebidas
                    End If

                End If


            End If

            '################################################################################################################################################################################################################################################################################################
            '| RECUPERA areceber
            '###############################################################################################################################################################################################################################################################################################
abrir:
            ' Reached in sequence or by the forced receivables jump. A one-second delay comes
            ' before the MySQL fetch, and in forced mode this fetch is all that runs. An exception
            ' here is swallowed with the flag still set, so the run falls through to the
            ' receivables pull.
            Try

                Await Task.Delay(1000)

                Dim __dtMysqlAreceber As Object = Await ObterDadosMysqlAreceber_Async(oIDdaEmpresaBubble)


                If forcarBaixaAReceberInterno = True Then
                    forcarBaixaAReceberInterno = False
                    retornoSincronismoinicial = True
                    Return retornoSincronismoinicial
                End If
            Catch ex As Exception

            End Try

            ' Pulls receivables to be created locally, and the call sets retorno,
            ' desSerealizaAreceber and resultSDataset. Null results jump past the loop to
            ' finalizarreceberRecebidas.
            Await ConsultaAreceber_ALANCAR_PorID_DA_EMPRESA()
            If Me.retorno = True Then


                If Me.desSerealizaAreceber.response.results Is Nothing Then
                    GoTo finalizarreceberRecebidas
                End If

                If desSerealizaAreceber.response.results.Count > 0 Then

                    Dim DtvComandas = New DataView(resultSDataset.Tables(1))
                    ' Sorting the view on vencimento makes the titles get inserted in due-date
                    ' order.
                    DtvComandas.Sort = "vencimento"
                    Dim dtComandas = DtvComandas.ToTable


                    For Each caixasbubble As DataRow In dtComandas.Rows

                        ' Dates arrive as text and are reduced to the current culture's short date
                        ' before going into the SQL.
                        Dim dvencimento As String = FormatDateTime(caixasbubble("vencimento").ToString.Trim, Microsoft.VisualBasic.DateFormat.ShortDate)
                        ' Client and account codes must be integers. Long.Parse with the invariant
                        ' culture rejects text such as 12.5 or an empty value, and the
                        ' FormatException reaches the outer Catch, which logs it and ends the run
                        ' without computing balances.
                        Dim ncliforcpfoucnpjBUBBLE As String = Long.Parse(caixasbubble("codigo_cliente").ToString.Trim, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture) ' codigo da conta areceber
                        Dim Cconta As String = Long.Parse(caixasbubble("codigo_contagerencial").ToString.Trim, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture) 'cx_conta
                        Dim demissao As String = FormatDateTime(caixasbubble("emissao").ToString.Trim, Microsoft.VisualBasic.DateFormat.ShortDate)
                        Dim nclifornomeBUBBLE As String = caixasbubble("nome_cliente").ToString.Trim 'nome codigo
                        ' The remote amount uses a dot. Swapping it for a comma and formatting to
                        ' two places assumes a comma-decimal culture: 150.5 becomes 150,50, and
                        ' the text then goes through ReverteDecimel in the insert.
                        Dim valorTITULOARECEBER As String = FormatNumber(caixasbubble("saldo").ToString.Trim.Replace(".", ","), 2)
                        Dim tipoBUBBLE As String = caixasbubble("tipo_doc").ToString.Trim
                        Dim DocBUBBLE As String = caixasbubble("documento").ToString.Trim
                        Dim cinstr As String = caixasbubble("descricao_contagerencial").ToString.Trim
                        Dim ccusto As Integer = 0
                        Dim ncusto As String = ""
                        ' ccusto is assigned before ncusto is read, so a result without an ncusto
                        ' column keeps the cost center number with an empty name. A non-numeric
                        ' ccusto fails the implicit Integer conversion and stays 0.
                        Try
                            ccusto = caixasbubble("ccusto").ToString.Trim
                            ncusto = caixasbubble("ncusto").ToString.Trim
                        Catch ex As Exception

                        End Try

                        ' A positive cost center that is missing from CX_CCusto is created first,
                        ' with Desab False, so the title can refer to it.
                        If ccusto > 0 Then

                            _ConsultaGenericaBo = New ConsultaGenericaBo
                            Dim __dtccusto As DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from CX_CCusto where CCUSTO =" & ccusto)

                            If __dtccusto.Rows.Count = 0 Then
                                Await Adiciona_CX_CustoSinc("insert into  CX_CCusto (CCusto,NCUsto,Desab)  values (" & ccusto & ",'" & ncusto.Replace("'", "''") & "'," & False & ")")
                            End If
                        End If

                        Dim IDBubble As String = caixasbubble("_id").ToString.Trim
                        ' Origem1 and NF receive the document text up to its first space: 123 A
                        ' yields 123. A document without spaces is used whole.
                        Dim partes() As String = DocBUBBLE.Split(New Char() {" "c})
                        Dim primeiraparte As String = partes(0)

                        ' DMov is today's date, Valor and Saldo both take the remote saldo, Forma
                        ' is the fixed 160, and Sinc is True so the pulled title is not uploaded
                        ' back. The document, its first part and the remote id are passed along
                        ' with the SQL.
                        Await AdicionaAreceberSINC("insert into areceber  (DVenc,Origem1,CCliFor,nclifor,CConta,Forma,TDoc,Doc,DMov,DEmis,Valor,Saldo,Obs1,NF,Sinc,ccusto)  values ('" & dvencimento & "','" & primeiraparte.Replace("'", "''") & "'," & ncliforcpfoucnpjBUBBLE & ",'" & nclifornomeBUBBLE.Replace("'", "''") & "'," & Cconta & "," & 160 & ",'" & tipoBUBBLE.Replace("'", "''") & "','" & DocBUBBLE.Replace("'", "''") & "','" & FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.ShortDate) & "','" & demissao & "'," & ReverteDecimel(valorTITULOARECEBER) & "," & ReverteDecimel(valorTITULOARECEBER) & ",'" & caixasbubble("observacao").ToString.Trim.Replace("'", "''") & "','" & primeiraparte.Replace("'", "''") & "'," & True & "," & ccusto & ")", True, DocBUBBLE, primeiraparte, IDBubble)

                    Next

                End If

            End If

finalizarreceberRecebidas:
            '############################################################################################################################################################################################################################
            '|   incluirAPAGAR  baixando todas as clifor do( visual para mysql  )
            '###########################################################################################################################################################################################################################
            If sinc_pagar_pagas = True Then
' Payables upload loop, following the same protocol. The APAGAR id keeps the id_areceber alias,
' and no nosso_numero or boleto column is selected.
incluirapagar:
                Carregaapagar = New DataTable()

                Carregaapagar = Await CarregaContasAPagarNaoSinc("SELECT TOP 200 APAGAR.CCusto  as ccusto,APAGAR.TDoc as tipo_doc, APAGAR.id as id_areceber, APAGAR.CCliFor AS codigo_cliente, APAGAR.NCliFor AS nome_cliente, APAGAR.CConta AS codigo_contagerencial, CX_CONTA.NConta AS descricao_contagerencial,  APAGAR.Doc AS documento, Format(APAGAR.DEmis,'mm/dd/yyyy 23:58:00') AS emissao, '" & oIDdaEmpresaBubble & "' as empresa , iif(Clifor.CGC<>'',Clifor.CGC,CLIFOR.CPF) as cpf_cnpj_cliente, APAGAR.Obs1 AS observacao, APAGAR.Saldo AS saldo,  APAGAR.valor AS valor,Format( APAGAR.dvenc,'mm/dd/yyyy 23:58:00') AS vencimento  FROM (APAGAR LEFT JOIN CX_CONTA ON APAGAR.CConta = CX_CONTA.CConta) LEFT JOIN CLIFOR ON APAGAR.CClifor = Clifor.CClifor  where (APAGAR.SINC =false and APAGAR.CClifor > 0 and isdate(Apagar.dvenc) =true and isdate(Apagar.dmov) =true and Apagar.valor >0) order by APAGAR.id ASC")


                If Carregaapagar.Rows.Count > 0 Then

                    Await Adiciona_APagar_BULK(Carregaapagar)


                    If retornoBulk = True Then
                        GoTo incluirapagar
                    Else
                        If Not sreponsea Is Nothing Then


                            If sreponsea.Content Is Nothing Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If


                            If sreponsea.Content.Trim.Contains("error") Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If
                            Await TestCorrect()
                            GoTo incluirapagar
                        End If
                        Await TestCorrect()
                        GoTo incluirapagar
                    End If

                End If


            End If

            '################################################################################################################################################################################################################################################################################################
            '| LANÇA CONTAS PAGAS
            '###############################################################################################################################################################################################################################################################################################
            Await ObterDadosMysqlLancarPagas_Async(oIDdaEmpresaBubble)

            ' _idBubble_ is the shared field checked after ObterDadosMysqlLancarPagas_Async. When
            ' it is blank, posting is skipped and the paid-title upload runs instead. When it is
            ' set, only results(0) is posted, and the code then jumps to finalizarreceber,
            ' skipping both the paid upload and the payables pull in this run.
            If _idBubble_.Trim <> "" Then

                ' Loads the paid title for that id into desSerealizaPagas.
                ' AtualizaDadosMysqlPagasIDBubble_Async then runs before any local posting.
                Await ConsultaPagas_PorID_e_EMPRESA(0, "", _idBubble_)
                Await AtualizaDadosMysqlPagasIDBubble_Async(_idBubble_)

                ' The integral baixa uses vpago, while the caixa, cofre and banco movements below
                ' use valor. A False result throws to the outer Catch, which logs the message and
                ' skips both the movements and the MySQL delete.
                Dim resultBaixa As Boolean = AdicionoCX_PAGAS(addCX_Pagas(0, desSerealizaPagas.response.results(0).documento.ToString, CInt(Val(desSerealizaPagas.response.results(0).codigo_cliente)), CDate(FormatDateTime(desSerealizaPagas.response.results(0).pagamento, Microsoft.VisualBasic.DateFormat.ShortDate)), isNumero(desSerealizaPagas.response.results(0).vpago.ToString), desSerealizaPagas.response.results(0).tipo_doc.ToString, 0, 0, "Integral", 0, Nothing, desSerealizaPagas.response.results(0).aorigem2.ToString, Nothing, desSerealizaPagas), "", True)
                If Not resultBaixa Then
                    Throw New Exception("Não foi possível efetuar a Baixa Integral do Documento : " & desSerealizaPagas.response.results(0).documento.ToString & ", do fornecedor : " & desSerealizaPagas.response.results(0).nome_cliente.ToString & vbCrLf & "Contacte o Suporte e informe o erro.")
                End If

                Dim formaPagamento As String = desSerealizaPagas.response.results(0).tipo_doc.ToString
                ' Maps the tipo_doc code to a label. DIN and CAR share the cash label, and BOL,
                ' CCD and BCO each get their own. Any other code is kept as it is and reaches the
                ' next Select unchanged.
                Select Case formaPagamento
                    Case "DIN", "CAR"
                        formaPagamento = "Dinheiro Caixa".ToUpper
                    Case "BOL"
                        formaPagamento = "Boleto".ToUpper
                    Case "CCD"
                        formaPagamento = "Cartão".ToUpper
                    Case "BCO"
                        formaPagamento = "PIX/Transferência".ToUpper
                End Select

                Dim formaPagamentoBusca As String = formaPagamento.Trim
                ' Both sides are uppercased, and a label must match a Case exactly to be posted:
                ' DINHEIRO CAIXA posts to the cash as DINHEIRO COFRE does to the safe. A value that
                ' matches no Case adds no movement, although the baixa above has already been posted.
                Select Case formaPagamentoBusca
                    Case "Caixa".ToUpper, "Dinheiro Caixa".ToUpper
                        dtCaixa.Add(AddCaixa(0, desSerealizaPagas.response.results(0).documento.ToString, CInt(Val(desSerealizaPagas.response.results(0).codigo_cliente.ToString)), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), CDbl(FormatNumber(desSerealizaPagas.response.results(0).valor.ToString, 2)), CInt(Val(desSerealizaPagas.response.results(0).codigo_contagerencial.ToString)), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), Nothing, desSerealizaPagas.response.results(0).documento.ToString, formaPagamento, True))
                    Case "Dinheiro Cofre".ToUpper, "COFRE", "Permuta".ToUpper
                        dtCofre.Add(addCofre(0, desSerealizaPagas.response.results(0).documento.ToString, CInt(Val(desSerealizaPagas.response.results(0).codigo_cliente.ToString)), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), CDbl(FormatNumber(desSerealizaPagas.response.results(0).valor.ToString, 2)), CInt(Val(desSerealizaPagas.response.results(0).codigo_contagerencial.ToString)), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), Nothing, desSerealizaPagas.response.results(0).documento.ToString, formaPagamento, True))
                    ' Card payments get an empty tipoBoleto, which makes the flag passed to
                    ' AddBoleto True; boleto and PIX pass False.
                    Case "Boleto".ToUpper, "PIX/Transferência".ToUpper, "Cartão".ToUpper
                        Dim tipoBoleto As String = ""
                        If formaPagamento.Trim = "PIX/Transferência".ToUpper Then tipoBoleto = "PIX/Transferência".ToUpper
                        If formaPagamento.Trim = "Boleto".ToUpper Then tipoBoleto = "Boleto".ToUpper
                        If formaPagamento.Trim = "Cartão".ToUpper Then tipoBoleto = ""
                        dtBanco.Add(AddBoleto(0, desSerealizaPagas.response.results(0).documento.ToString, CInt(Val(desSerealizaPagas.response.results(0).codigo_cliente.ToString)), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), CDbl(FormatNumber(desSerealizaPagas.response.results(0).valor.ToString, 2)), CInt(Val(desSerealizaPagas.response.results(0).codigo_contagerencial.ToString)), CDate(desSerealizaPagas.response.results(0).pagamento.ToString), tipoBoleto, If(tipoBoleto <> "", False, True), Nothing, desSerealizaPagas.response.results(0).documento.ToString, formaPagamento, True, Nothing))
                End Select

                ' Each item leaves its list as soon as it posts. The first failure throws, and only
                ' the items not yet posted stay queued.
                If dtCaixa.Count > 0 Then
                    ' ToArray iterates a copy, so removing the posted item from dtCaixa inside the
                    ' loop does not break the enumeration. The cofre and banco loops below work
                    ' the same way.
                    For Each itemCaixa In dtCaixa.ToArray()
                        Dim caixa As New CX_CAIXA
                        caixa = itemCaixa
                        Dim resultCaixa As Boolean = AdicionarMovimentoCaixa(caixa, itemCaixa.Doc)
                        If Not resultCaixa Then Throw New Exception("Não foi possível efetuar lançamento em Caixa Do Documento : " & itemCaixa.Doc & ", do cliente : " & itemCaixa.CCliFor & vbCrLf & "Contacte o Suporte e informe o erro.")
                        dtCaixa.Remove(itemCaixa)
                    Next
                End If

                If dtCofre.Count > 0 Then
                    For Each itemCofre In dtCofre.ToArray()
                        Dim cofre As New CX_COFRE
                        cofre = itemCofre
                        ' The cofre movement is keyed by Origem2, where caixa and banco use Doc.
                        Dim resultCofre As Boolean = AdicionarMovimentoCofre(cofre, itemCofre.Origem2)
                        If Not resultCofre Then Throw New Exception("Não foi possível efetuar lançamento em Cofre do Documento : " & itemCofre.Origem2 & ", do cliente : " & itemCofre.CCLifor & vbCrLf & "Contacte o Suporte e informe o erro.")
                        dtCofre.Remove(itemCofre)
                    Next
                End If

                If dtBanco.Count > 0 Then
                    For Each itemBanco In dtBanco.ToArray()
                        Dim banco As New CX_BANCO
                        banco = itemBanco
                        Dim resultBanco As Boolean = AdicionarMovimentoBoleto(banco, itemBanco.Doc)
                        If Not resultBanco Then Throw New Exception("Não foi possível efetuar lançamento em Boleto do Documento : " & itemBanco.Doc & ", do cliente : " & itemBanco.COrigem & vbCrLf & "Contacte o Suporte e informe o erro.")
                        dtBanco.Remove(itemBanco)
                    Next
                End If

                ' The MySQL record is deleted only after every movement has posted. _idBubble_ and
                ' _IDpagas are then cleared, so a later check of _idBubble_ finds it blank.
                Await DeletaDadosMysqlLancarPagas_Async(_idBubble_)
                _idBubble_ = ""
                _IDpagas = 0
                GoTo finalizarreceber
            End If

            '################################################################################################################################################################################################################################################################################################
            '| INCLUIR CONTAS PAGAS
            '###############################################################################################################################################################################################################################################################################################
            If sinc_pagar_pagas = True Then
' Upload loop for paid titles. pagamento is the movement date DMov, and vpago is the amount paid.
incluirapagas:
                Carregapagas = New DataTable()

                Carregapagas = Await CarregaContasPagasNaoSinc("SELECT TOP 200 CX_PAGAS.CCusto  as ccusto,CX_PAGAS.TDoc as tipo_doc, CX_PAGAS.id as id_recebidas, CX_PAGAS.CCliFor AS codigo_cliente, CX_PAGAS.NCliFor AS nome_cliente, CX_PAGAS.CConta AS codigo_contagerencial, CX_CONTA.NConta AS descricao_contagerencial,  CX_PAGAS.Doc AS documento, Format(CX_PAGAS.DMov,'mm/dd/yyyy 23:58:00') AS pagamento, '" & oIDdaEmpresaBubble & "' as empresa , iif(Clifor.CGC<>'',Clifor.CGC,CLIFOR.CPF) as cpf_cnpj_cliente, CX_PAGAS.Obs1 AS observacao, CX_PAGAS.pago as vpago,  CX_PAGAS.valor AS valor,Format( CX_PAGAS.dvenc,'mm/dd/yyyy 23:58:00') AS vencimento  FROM (CX_PAGAS LEFT JOIN CX_CONTA ON CX_PAGAS.CConta = CX_CONTA.CConta) LEFT JOIN CLIFOR ON CX_PAGAS.CClifor = Clifor.CClifor  where (CX_PAGAS.SINC =false and CX_PAGAS.CClifor > 0 and IsDate(CX_PAGAS.dVenc)=true and IsDate(CX_PAGAS.dmov)=true and CX_PAGAS.valor >0) order by CX_PAGAS.id ASC")
                If Carregapagas.Rows.Count > 0 Then


                    Await Adiciona_Pagas_BULK(Carregapagas)


                    If retornoBulk = True Then
                        GoTo incluirapagas
                    Else
                        If Not sreponsea Is Nothing Then


                            If sreponsea.Content Is Nothing Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If


                            If sreponsea.Content.Trim.Contains("error") Then
                                retornoSincronismoinicial = False
                                Exit Function
                            End If
                            Await TestCorrect()
                            GoTo incluirapagas
                        End If
                        Await TestCorrect()
                        GoTo incluirapagas
                    End If

                End If


            End If

            '################################################################################################################################################################################################################################################################################################
            '| RECUPERA APAGAR
            '###############################################################################################################################################################################################################################################################################################
abrirApagar:
            ' Mirror of abrir for payables: in forced mode the call returns True right after the
            ' fetch. Otherwise the pull below runs only when sinc_pagar_pagas is set.
            Try

                Await Task.Delay(1000)

                Dim __dtMysqlApagar As Object = Await ObterDadosMysqlApagar_Async(oIDdaEmpresaBubble)
                If forcarBaixaApagarInterno = True Then
                    forcarBaixaApagarInterno = False
                    retornoSincronismoinicial = True
                    Return retornoSincronismoinicial
                End If
            Catch ex As Exception

            End Try

            If sinc_pagar_pagas = True Then

                Await ConsultaApagar_ALANCAR_PorID_DA_EMPRESA()
                If Me.retorno = True Then


                    If Me.desSerealizaApagar.response.results Is Nothing Then
                        ' Null results jump straight to the balances.
                        GoTo finalizarreceber
                    End If

                    If desSerealizaApagar.response.results.Count > 0 Then

                        Dim DtvComandas = New DataView(resultSDataset.Tables(1))
                        DtvComandas.Sort = "vencimento"
                        Dim dtComandas = DtvComandas.ToTable

                        For Each caixasbubble As DataRow In dtComandas.Rows

                            ' Parsing and formatting follow the receivables pull exactly,
                            ' including the integer check on the client and account codes and the
                            ' comma-decimal amount.
                            Dim dvencimento As String = FormatDateTime(caixasbubble("vencimento").ToString.Trim, Microsoft.VisualBasic.DateFormat.ShortDate)
                            Dim ncliforcpfoucnpjBUBBLE As String = Long.Parse(caixasbubble("codigo_cliente").ToString.Trim, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture) ' codigo da conta areceber
                            Dim Cconta As String = Long.Parse(caixasbubble("codigo_contagerencial").ToString.Trim, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture) 'cx_conta
                            Dim demissao As String = FormatDateTime(caixasbubble("emissao").ToString.Trim, Microsoft.VisualBasic.DateFormat.ShortDate)
                            Dim nclifornomeBUBBLE As String = caixasbubble("nome_cliente").ToString.Trim 'nome codigo
                            Dim valorTITULOARECEBER As String = FormatNumber(caixasbubble("saldo").ToString.Trim.Replace(".", ","), 2)
                            Dim tipoBUBBLE As String = caixasbubble("tipo_doc").ToString.Trim
                            Dim DocBUBBLE As String = caixasbubble("documento").ToString.Trim
                            Dim cinstr As String = caixasbubble("descricao_contagerencial").ToString.Trim
                            Dim IDBubble As String = caixasbubble("_id").ToString.Trim

                            Dim ccusto As Integer = 0
                            Dim ncusto As String = ""
                            Try
                                ccusto = caixasbubble("ccusto").ToString.Trim
                                ncusto = caixasbubble("ncusto").ToString.Trim
                            Catch ex As Exception

                            End Try

                            If ccusto > 0 Then

                                _ConsultaGenericaBo = New ConsultaGenericaBo
                                Dim __dtccusto As DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from CX_CCusto where CCUSTO =" & ccusto)

                                If __dtccusto.Rows.Count = 0 Then
                                    Await Adiciona_CX_CustoSinc("insert into  CX_CCusto (CCusto,NCUsto,Desab)  values (" & ccusto & ",'" & ncusto.Replace("'", "''") & "'," & False & ")")
                                End If
                            End If
                            Dim partes() As String = DocBUBBLE.Split(New Char() {" "c})
                            Dim primeiraparte As String = partes(0)
                            ' Same mapping as for receivables, except that apagar gets no NF
                            ' column. Sinc True keeps the pulled payable out of the upload query.
                            Await AdicionaApagarSINC("insert into apagar  (DVenc,Origem1,CCliFor,nclifor,CConta,Forma,TDoc,Doc,DMov,DEmis,Valor,Saldo,Obs1,Sinc,ccusto)  values ('" & dvencimento & "','" & primeiraparte.Replace("'", "''") & "'," & ncliforcpfoucnpjBUBBLE & ",'" & nclifornomeBUBBLE.Replace("'", "''") & "'," & Cconta & "," & 160 & ",'" & tipoBUBBLE.Replace("'", "''") & "','" & DocBUBBLE.Replace("'", "''") & "','" & FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.ShortDate) & "','" & demissao & "'," & ReverteDecimel(valorTITULOARECEBER) & "," & ReverteDecimel(valorTITULOARECEBER) & ",'" & caixasbubble("observacao").ToString.Trim.Replace("'", "''") & "'," & True & "," & ccusto & ")", True, DocBUBBLE, primeiraparte, IDBubble)

                        Next

                    End If

                End If

            End If

finalizarreceber:

            '################################################################################################################################################################################################################
            '| SALDOS
            '################################################################################################################################################################################################################


            If sinc_receber_recebidas = True OrElse sinc_pagar_pagas = True Then

                'Caixa
                Try
                    ' Balances run when either financial flag is set, with a one-second pause
                    ' after each of the first two steps. Each step has its own Try, so a failure
                    ' in one does not stop the next, and errors here never reach the log.
                    SaldosGeral()
                    Await Task.Delay(1000)
                Catch ex As Exception

                End Try

                'Banco
                Try
                    SaldosContas()
                    Await Task.Delay(1000)
                Catch ex As Exception

                End Try


                ' Aqui movimenta o saldo entre contas
                Try
                    ' Runs last, after both balance steps, and also only when a financial flag is
                    ' set.
                    Movimenta_saldo_Entre_contas(oIDdaEmpresaBubble)

                Catch ex As Exception

                End Try

            End If


            ' Reached only when every enabled section has finished without an Exit Function or an
            ' exception.
            retornoSincronismoinicial = True

        Catch ex As Exception
            ' Any unhandled exception lands here. Wait.BLL.Wait.Close runs first, then the message
            ' and stack trace are logged to C:\JOIN\LOG\ with the user and time, and the call
            ' returns False.
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim logRetorno As String = "Erros SincronismoPesado SINC"
            msgLog = "Erro no processo " & vbCrLf & "" & strResponse & "" & vbCrLf & vbCrLf & "" & ex.Message & "" & vbCrLf & "" & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & ""
            _log.Log("C:\JOIN\LOG\", msgLog, logRetorno)
            _log = Nothing
        End Try

        ' Reset after normal completion and after the outer Catch. The Exit Function paths and the
        ' forced Return paths leave before reaching it.
        tonomeiodeumaconversacombubble = False
        Return retornoSincronismoinicial
    End Function

End Class
