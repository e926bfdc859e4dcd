Imports System.IO
Imports Key.BLL
Imports Extencoes_Solar.Solar.Extencao
Public Class VerificaCliente
    Public Sub RegistraEvento(texto As String)
        If Directory.Exists("C:\Join\Log") = False Then
            Directory.CreateDirectory("C:\Join\Log")
        End If
        File.AppendAllText(LogArquivo, Convert.ToString(DateTime.Now.ToString + ": ") + texto + vbCrLf)
    End Sub
    Private frmModalGlobal As Form = New Form()
    Private IncluirKeyEmpresa As Key.BLL.IncluirKey_EmpresaBo
    Private IncluiChaveRegistro As Key.BLL.IncluiChaveRegistroBo
    Private AlterarChaveKeySys As Key.BLL.AlterarValorKey_SysBo
    Private AlterarChaveKeyUsuario As Key.BLL.AlterarCaminhoDadosKey_UsuarioBo
    Private AdicionarCliente As Cadastro.BLL.AdicionarClienteResumidoBo
    Private _ObterChaveLocal As Key.BLL.ObterDadosChaveBo
    Private stxtStringConexao As String = ""
    Public nomeOnline As String
    Public bloqueado As Integer
    Public cadastro As Date
    Public vencimento As Date
    Public diaspvence As Integer
    Public ultimologin As Date
    Public pago As Integer
    Public registrado As Date
    Public versaoCliente
    Public chavesdelicenca
    Private LogArquivo As String = "C:\Join\Log\LogWeb.txt"

    Public Function IncluirEmpresaLocal(ByVal NEmpr As String, ByVal Fant As String, ByVal [End] As String,
                 ByVal Bair As String, ByVal Cid As String, ByVal UF As String, ByVal Cep As String,
                 ByVal Fone As String, ByVal CGC As String, ByVal IE As String,
                 ByVal CCid As String, Optional ByVal CRT As String = "1",
                Optional ByVal email As String = "",
                 Optional ByVal CCusto As Integer = 1, Optional ByVal DIAS_PARA_VENCER As Integer = 40,
                 Optional ByVal Cadastro As DateTime = Nothing, Optional ByVal CONECTADO As Integer = 1,
                 Optional ByVal ULTIMO_LOGIN As DateTime = Nothing) As Boolean

        Dim bOK As Boolean = False

        Try

            IncluirKeyEmpresa = New Key.BLL.IncluirKey_EmpresaBo()
            bOK = IncluirKeyEmpresa.IncluirKey_Empresa(NEmpr, Fant,
                                                       [End].Trim.PreparaStringNFe(True),
                                                       Bair.Trim.PreparaStringNFe(True),
                                                       Cid.Trim().PreparaStringNFe(True),
                                                       UF.Trim,
                                                       Cep.Trim.PreparaStringNFe(True, True), Fone.Trim,
                                                       CGC.Trim, IE.Trim,
                                                       CCid.Trim,
                                                       False, CRT, email.Trim, 1)

            If bOK = False Then
                Throw New Key.BLL.IncluirKey_EmpresaExceptions
            End If


            'INCLUIR NA KEY_SYS OS DADOS LOCAIS DA EMPRESA
            AlterarChaveKeySys = New Key.BLL.AlterarValorKey_SysBo
            AlterarChaveKeyUsuario = New Key.BLL.AlterarCaminhoDadosKey_UsuarioBo


            bOK = AlterarChaveKeySys.AlterarValorKey_Sys(CGC.Trim, "1", "")
            bOK = AlterarChaveKeySys.AlterarValorKey_Sys(UF.Trim, "13", "")


            If CRT.Trim = "1" Then
                bOK = AlterarChaveKeySys.AlterarValorKey_Sys("1", "95", "")
                bOK = AlterarChaveKeySys.AlterarValorKey_Sys("1", "120", "")
                bOK = AlterarChaveKeySys.AlterarValorKey_Sys("500", "504", "")
            Else
                bOK = AlterarChaveKeySys.AlterarValorKey_Sys("0", "95", "")
                bOK = AlterarChaveKeySys.AlterarValorKey_Sys("0", "120", "")
                bOK = AlterarChaveKeySys.AlterarValorKey_Sys("090", "504", "")
            End If

            bOK = AlterarChaveKeySys.AlterarValorKey_Sys(Cid.Trim().PreparaStringNFe(True), "20", "")
            bOK = AlterarChaveKeySys.AlterarValorKey_Sys("2", "572", "")
            bOK = AlterarChaveKeySys.AlterarValorKey_Sys("3", "573", "")
            bOK = AlterarChaveKeySys.AlterarValorKey_Sys("1", "574", "")

            Dim caminhodb As String = stxtStringConexao.Trim.Replace("PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=", "")

            Try
                bOK = AlterarChaveKeyUsuario.AlterarCaminhoDadosKey_Usuario(caminhodb)
            Catch ex As Key.BLL.AlterarCaminhoDadosKey_UsuarioExceptions
                frmModalGlobal = New Solar.Core.MetroMessageBox("Erro.", "Caminho de Dados não alterado na Key_Usuario.", Solar.Core.MetroMessageBox.Tipo.ModalWARNING, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
            End Try

            Try
                AdicionarCliente = New Cadastro.BLL.AdicionarClienteResumidoBo()
                bOK = AdicionarCliente.AdicionarClienteResumido(1, NEmpr, IE.Trim, True,
                 CGC.Trim, Cep.Trim.PreparaStringNFe(True, True), Cid.Trim().PreparaStringNFe(True),
                 Bair.Trim.PreparaStringNFe(True), UF.Trim, CCid.Trim(), [End].Trim().PreparaStringNFe(True),
                 email.Trim, Fant, "CLI", False)

                If bOK = False Then
                    Throw New Cadastro.BLL.AdicionarClienteResumidoExceptions
                End If
            Catch ex As Cadastro.BLL.AdicionarClienteResumidoExceptions

            End Try

            Try
                AdicionarCliente = New Cadastro.BLL.AdicionarClienteResumidoBo()
                bOK = AdicionarCliente.AdicionarClienteResumido(2, "VENDEDOR", "", False, "", Cep.Trim.PreparaStringNFe(True, True), Cid.Trim().PreparaStringNFe(True),
                 Bair.Trim.PreparaStringNFe(True), UF.Trim, CCid.Trim(), [End].Trim().PreparaStringNFe(True),
                "", "VENDEDOR", "FUN", True)

                If bOK = False Then
                    Throw New Cadastro.BLL.AdicionarClienteResumidoExceptions
                End If
            Catch ex As Cadastro.BLL.AdicionarClienteResumidoExceptions

            End Try

            Try
                AdicionarCliente = New Cadastro.BLL.AdicionarClienteResumidoBo()
                bOK = AdicionarCliente.AdicionarClienteResumido(3, "CONSUMIDOR", "", False, "", Cep.Trim.PreparaStringNFe(True, True), Cid.Trim().PreparaStringNFe(True),
                 Bair.Trim.PreparaStringNFe(True), UF.Trim, CCid.Trim(), [End].Trim().PreparaStringNFe(True),
                "", "CONSUMIDOR", "CLI", False)

                If bOK = False Then
                    Throw New Cadastro.BLL.AdicionarClienteResumidoExceptions
                End If
            Catch ex As Cadastro.BLL.AdicionarClienteResumidoExceptions

            End Try

            Dim stxtLinha As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location.Trim.ToUpper())
            stxtLinha = stxtLinha.Replace("BIN", "DRIVERS")
            Dim sSenha As String
            sSenha = EncryptINI("Win32", "SamplepassWord")

            'Inserindo os dados no Doc.ini
            WriteINI("Platf", "Plat", sSenha, stxtLinha & "\Doc.ini")
            WriteINI("Drv/Prov", "Drv", "Access", stxtLinha & "\Doc.ini")
            WriteINI("DLL", "NDLL", "", stxtLinha & "\Doc.ini")
            WriteINI("BEMATECH", "ECF", "", stxtLinha & "\Doc.ini")
            WriteINI("LINHAACC", "LINHA", caminhodb, stxtLinha & "\Doc.ini")
            WriteINI("NOMECAMINHODB", "NOMECAMIN", caminhodb, stxtLinha & "\Doc.ini")

        Catch ex As Exception
            RegistraEvento("Rotina :  IncluirEmpresaLocal " & ex.Message)
        Finally
            IncluirKeyEmpresa = Nothing
        End Try

        Return bOK
    End Function

    Public Function GerarChave171(ByVal CGC As String,
                 ByVal DIAS_PARA_VENCER As String, ByVal Cadastro As String) As String

        Dim CHAVES As String = ""
        Try
            CHAVES = (ChavedeRegistro(CGC.Trim(), DIAS_PARA_VENCER, Cadastro)).trim
        Catch ex As Exception
            RegistraEvento("Rotina :  GerarChave171 " & ex.Message)

        End Try

        Return CHAVES

    End Function

    Public Function IncluirChavedeRegistroLocal(ByVal CGC As String,
                Optional ByVal DIAS_PARA_VENCER As Integer = 40,
                 Optional ByVal Cadastro As DateTime = Nothing, Optional ByVal txtStringConexao As String = "") As Boolean

        stxtStringConexao = txtStringConexao

        Dim ok As Boolean = False


        'Verifica se o Registro já Foi Adicionado

        IncluiChaveRegistro = New Key.BLL.IncluiChaveRegistroBo()

        Try
            Dim CHAVE As String = (ChavedeRegistro(CGC.Trim(), DIAS_PARA_VENCER, Cadastro)).trim
            Dim stxtStatus As String
            Dim sNSerie As String = ""
            Dim sDoc As String = ""
            Dim sNLinhas As Integer
            Dim dTam As Single = 0.0
            Dim SNFs As String

            SNFs = EncryptINI("Win32", "SamplepassWord")
            stxtStatus = "ATIVO"
            stxtStatus = EncryptINI(stxtStatus, "SamplePassword")

            Dim DIAS_PARA_VENCER1 = FormatDateTime(DateAdd("d", DIAS_PARA_VENCER, Cadastro), DateFormat.ShortDate)

            Dim DIAS_PARA_VENCER2 = EncryptINI(DIAS_PARA_VENCER, "SamplepassWord")
            Dim DIAS_PARA_VENCER3 = EncryptINI(DIAS_PARA_VENCER1, "SamplepassWord")
            Dim Cadastro2 = EncryptINI(Cadastro, "SamplepassWord")

            Dim stxtlinha As StringDeConecao.LinhaDeConexao
            stxtlinha = New StringDeConecao.LinhaDeConexao()
            Dim _stxtStringConexao = txtStringConexao.Trim()
            stxtlinha.ConnectionString(_stxtStringConexao)

            ok = IncluiChaveRegistro.IncluirChaveDeRegistroBo(stxtStatus, CHAVE, ExtencaoSolar.Left(DIAS_PARA_VENCER2, 4), DIAS_PARA_VENCER3, Cadastro2,
                                                  EncryptINI(CGC.Trim(), "SamplepassWord"))
            If ok = False Then
                Throw New Key.BLL.IncluirKey_EmpresaExceptions
            End If


        Catch ex As Exception
            RegistraEvento("Rotina :  IncluirChavedeRegistroLocal " & ex.Message)
        Finally
            IncluiChaveRegistro = Nothing
            IncluirKeyEmpresa = Nothing
        End Try

        Return ok

    End Function

    Public Sub VerificaRegistro(ByVal cnpj As String)

        Dim serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim resultado As Object = Nothing
        Try
            Dim API As New API()
            Dim resultadostring As String = API.ConsultaChavedeRegistro(cnpj)

            If resultadostring Is Nothing Then
                Exit Sub
            End If

            If resultadostring.Trim = "null" Then
                Exit Sub
            End If

            chavesdelicenca = resultado
            Try
                resultado = serializer.Deserialize(Of List(Of Object))(resultadostring)


            Catch ex As Exception
                Throw New Exception(resultadostring)
            End Try

            For Each item In resultado
                vencimento = FormatDateTime(item("vencimento"), DateFormat.ShortDate)
                pago = item("pago")
                registrado = FormatDateTime(item("registrado"), DateFormat.GeneralDate)
            Next

        Catch ex As Exception
            RegistraEvento("Rotina :  VerificaRegistro " & ex.Message)

        Finally
            chavesdelicenca = resultado

        End Try


    End Sub
    Public Sub AtualizarComando(ByVal id As Integer)

        Dim resultado As String = ""
        Dim API As New API()
        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                resultado = API.Atualizarcomando(id)

                If resultado Is Nothing Then
                    Exit Sub
                End If

                If resultado.Trim = "null" Then
                    Exit Sub
                End If

                If resultado.Trim.Contains("OK") Then

                    resultado = "OK"

                End If
            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  AtualizarComando " & ex.Message)
        End Try


    End Sub
    Public Sub AtualizaVersaoCliente(ByVal idversao As Integer, ByVal versao As String)

        Dim resultado As String = ""
        Dim API As New API()
        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                resultado = API.AtualizaVersaoCliente(idversao, versao)

                If resultado Is Nothing Then
                    Exit Sub
                End If

                If resultado.Trim = "null" Then
                    Exit Sub
                End If

                If resultado.Trim.Contains("OK") Then

                    resultado = "OK"

                End If
            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  AtualizaVersaoCliente " & ex.Message)
        End Try


    End Sub
    Public Sub AtualizaImagemPrintTelaCliente(ByVal cpf_cnpj As String, ByVal print() As Byte)

        Dim resultado As Stream
        Dim API As New API()
        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                resultado = API.AtualizaImagemPrintTelaCliente(cpf_cnpj, print)

                If resultado Is Nothing Then
                    Exit Sub
                End If


            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  AtualizaImagemPrintTelaCliente " & ex.Message)
        End Try


    End Sub
    Public Function BuscarComandos(ByVal cnpj As String)


        Dim serializer As System.Web.Script.Serialization.JavaScriptSerializer = Nothing
        Dim resultado As Object = Nothing
        Try
            Dim API As New API()
            Dim resultadostring As String = API.BuscarComandos(cnpj)

            If resultadostring Is Nothing Then
                Exit Function
            End If

            If resultadostring.Trim = "null" Then
                Exit Function
            End If

            chavesdelicenca = resultado
            Try
                serializer = New System.Web.Script.Serialization.JavaScriptSerializer()
                resultado = serializer.Deserialize(Of List(Of Object))(resultadostring)


            Catch ex As Exception
                Throw New Exception(resultadostring)
            End Try


        Catch ex As Exception
            RegistraEvento("Rotina :  BuscarComandos " & ex.Message)
        End Try

        Return resultado


    End Function
    Public Function BuscarVersaoCliente(ByVal cnpj As String)


        Dim serializer As System.Web.Script.Serialization.JavaScriptSerializer = Nothing
        Dim resultado As Object = Nothing
        Try
            Dim API As New API()
            Dim resultadostring As String = API.BuscarVersaoCliente(cnpj)

            If resultadostring Is Nothing Then
                Exit Function
            End If

            If resultadostring.Trim = "null" Then
                Exit Function
            End If

            versaoCliente = resultado
            Try
                serializer = New System.Web.Script.Serialization.JavaScriptSerializer()
                resultado = serializer.Deserialize(Of List(Of Object))(resultadostring)


            Catch ex As Exception
                Throw New Exception(resultadostring)
            End Try


        Catch ex As Exception
            RegistraEvento("Rotina :  BuscarVersaoCliente " & ex.Message)
        End Try

        Return resultado


    End Function
    Public Function VerificaEmpresa(ByVal CGC As String) As Boolean

        Dim retorno As Boolean = False

        Try
            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                Dim API As New API()
                Dim result As String = API.ConsultaClientes("buscaclientes.php", "cpf_cnpj", CGC)

                If result Is Nothing Then
                    Exit Function
                End If

                If result IsNot Nothing Then

                    If result.Trim <> "null" Then

                        Dim serializer As System.Web.Script.Serialization.JavaScriptSerializer
                        serializer = New System.Web.Script.Serialization.JavaScriptSerializer()

                        Dim resultado

                        Try
                            resultado = serializer.Deserialize(Of List(Of Object))(result)
                        Catch ex As Exception
                            Throw New Exception(result)
                        End Try


                        For Each item In resultado
                            nomeOnline = item("nome")
                            bloqueado = item("bloqueado")
                            cadastro = FormatDateTime(item("cadastro"), DateFormat.ShortDate)
                            diaspvence = item("dias_para_vencer")
                            ultimologin = item("ultimo_login")
                        Next

                    End If

                End If

                Try
                    If nomeOnline.Trim <> "" Then

                        VerificaRegistro(CGC)
                        retorno = True
                    End If
                Catch ex As Exception

                End Try
            End If

            Return retorno

        Catch ex As Exception
            RegistraEvento("Rotina :  VerificaEmpresa " & ex.Message)

        End Try


    End Function

    Public Function AlterarStatusCliente(ByVal CGC As String, ByVal conectado As Integer, ByVal ultimo_login As Date) As String

        Dim retorno As String = ""
        Dim API As New API()

        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                retorno = API.AtualizarStatusConexao("atualizarstatuscadastrocliente.php", CGC.Trim(), conectado, ultimo_login)

                If retorno Is Nothing Then
                    Return retorno
                End If

                If retorno.Trim = "null" Then
                    Return retorno
                End If

                If retorno.Trim.Contains("OK") Then

                    retorno = "OK"

                End If
            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  AlterarStatusCliente " & ex.Message)
        End Try

        Return retorno

    End Function

    Public Function AtualizaIdTeamviewer(ByVal CGC As String, ByVal idTeam As Integer, ByVal senhateam As String) As String

        Dim retorno As String = ""
        Dim API As New API()

        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                retorno = API.AtualizaIdTeamviewer("atualizasenhateamviewer.php", CGC.Trim(), idTeam, senhateam)

                If retorno Is Nothing Then
                    Return retorno
                End If

                If retorno.Trim = "null" Then
                    Return retorno
                End If

                If retorno.Trim.Contains("OK") Then

                    retorno = "OK"

                End If
            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  AtualizaIdTeamviewer " & ex.Message)

        End Try

        Return retorno

    End Function
    Public Sub AtualizoDiasInativo()

        Dim resultado As String = ""
        Dim API As New API()
        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                resultado = API.AtualizoDiasInativo()

                If resultado Is Nothing Then
                    Exit Sub
                End If

                If resultado.Trim = "null" Then
                    Exit Sub
                End If

                If resultado.Trim.Contains("OK") Then

                    resultado = "OK"

                End If
            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  AtualizoDiasInativo " & ex.Message)
        End Try


    End Sub

    Public Sub LogoutPorInatividade()

        Dim resultado As String = ""
        Dim API As New API()
        Try

            If Verificar_conexion_a_internet("", Nothing, Nothing) Then

                resultado = API.LogoutPorInatividade()

                If resultado Is Nothing Then
                    Exit Sub
                End If

                If resultado.Trim = "null" Then
                    Exit Sub
                End If

                If resultado.Trim.Contains("OK") Then

                    resultado = "OK"

                End If
            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  LogoutPorInatividade " & ex.Message)
        End Try


    End Sub

    Public Function IncluirEmpresa2020(ByVal NEmpr As String, ByVal Fant As String, ByVal [End] As String,
                ByVal Bair As String, ByVal Cid As String, ByVal UF As String, ByVal Cep As String,
                ByVal Fone As String, ByVal CGC As String, ByVal IE As String,
                ByVal CCid As String, Optional ByVal CRT As String = "1",
                Optional ByVal email As String = "",
                Optional ByVal CCusto As Integer = 1, Optional ByVal DIAS_PARA_VENCER As Integer = 40,
                Optional ByVal Cadastro As DateTime = Nothing, Optional ByVal CONECTADO As Integer = 1,
                Optional ByVal ULTIMO_LOGIN As DateTime = Nothing, Optional ByVal txtStringConexao As String = "",
                Optional ByVal responsavel As String = "")

        Dim bOK As Boolean = False
        stxtStringConexao = txtStringConexao

        Try

            If Not Verificar_conexion_a_internet("", Nothing, Nothing) Then
incluid:
                bOK = IncluirEmpresaLocal(NEmpr, Fant, [End].Trim.PreparaStringNFe(True),
                                                  Bair.Trim.PreparaStringNFe(True), Cid.Trim.PreparaStringNFe(True), UF.Trim,
                                                  Cep.Trim.PreparaStringNFe(True, True), Fone.Trim,
                                                  CGC.Trim, IE.Trim, CCid.Trim, CRT, email.Trim, 1)

                If bOK = False Then
                    Throw New Key.BLL.IncluirKey_EmpresaExceptions
                End If

                bOK = IncluirChavedeRegistroLocal(CGC.Trim, DIAS_PARA_VENCER, Cadastro, txtStringConexao)

                If bOK = False Then
                    Throw New Key.BLL.IncluirKey_EmpresaExceptions
                End If

            Else

                Dim API As New API()
                Dim result As String = API.ConsultaClientes("buscaclientes.php", "cpf_cnpj", CGC)

                If result IsNot Nothing Then

                    If result.Trim <> "null" Then

                        Dim serializer As System.Web.Script.Serialization.JavaScriptSerializer
                        serializer = New System.Web.Script.Serialization.JavaScriptSerializer()

                        Dim resultado

                        Try
                            resultado = serializer.Deserialize(Of List(Of Object))(result)
                        Catch ex As Exception
                            Throw New Exception(result)
                        End Try

                        For Each item In resultado
                            nomeOnline = item("nome")
                            bloqueado = item("bloqueado")
                            Cadastro = FormatDateTime(item("cadastro"), DateFormat.ShortDate)
                            Dim DIAS_PARA_VENCER_VIEW = ""
                            DIAS_PARA_VENCER_VIEW = item("dias_para_vencer")
                            Dim dataalterar As String = DateAdd("d", CInt(DIAS_PARA_VENCER_VIEW), Date.Now)

                            If DateValue(FormatDateTime(Date.Now, DateFormat.ShortDate)) < DateValue(FormatDateTime(dataalterar, DateFormat.ShortDate)) Then
                                GoTo incluid
                            End If

                        Next

                    Else

                        result = API.AdicionaClientes("incluirclientes.php", CGC.Trim, DIAS_PARA_VENCER, Cadastro, 1, responsavel, NEmpr, Fant, True)

                        If result IsNot Nothing Then
                            If result.Trim <> "null" Then

                                If result.Trim.Contains("OK") Then

                                    GoTo incluid

                                Else
                                    frmModalGlobal = New Solar.Core.MetroMessageBox("Erro Inesperado.", "Tivemos um problema ao incluir o novo cliente na base de dados Remota." + vbCrLf + "Por favor entre em contato pelo suporte whatsapp e informe o problema (00) 0 0000-0000" + vbCrLf + "Obrigado.",
                              Solar.Core.MetroMessageBox.Tipo.ModalERROR, 0, "", "", False, False, "")
                                    frmModalGlobal.ShowDialog()
                                End If

                            End If

                        Else

                            frmModalGlobal = New Solar.Core.MetroMessageBox("Comunicação com o Servidor de Licenças.", "Não conseguimos conexão com o servidor de licenças." + vbCrLf + "Iremos concluir a instalação apenas LOCAL, e verificar os dados com o servidor posteriormente.",
                                  Solar.Core.MetroMessageBox.Tipo.ModalERROR, 0, "", "", False, False, "")
                            frmModalGlobal.ShowDialog()
                            GoTo incluid

                        End If

                    End If

                Else
                    frmModalGlobal = New Solar.Core.MetroMessageBox("Comunicação com o Servidor de Licenças.", "Não conseguimos conexão com o servidor de licenças." + vbCrLf + "Iremos concluir a instalação apenas LOCAL, e verificar os dados com o servidor posteriormente.",
                           Solar.Core.MetroMessageBox.Tipo.ModalERROR, 0, "", "", False, False, "")
                    frmModalGlobal.ShowDialog()
                    GoTo incluid

                End If


            End If

        Catch ex As Exception
            RegistraEvento("Rotina :  IncluirEmpresa2020 " & ex.Message)

        End Try

        Return bOK

    End Function


    Public Function IncluirVersaoCliente(ByVal cpf_cnpj_cliente As String, ByVal versao As String) As String


        Dim retorno As String = ""
        Dim API As New API()

        Try

            retorno = API.IncluirVersao(cpf_cnpj_cliente.trim, versao)

            If retorno Is Nothing Then
                Return retorno
            End If

            If retorno.Trim = "null" Then
                Return retorno
            End If


        Catch ex As Exception
            RegistraEvento("Rotina :  IncluirVersaoCliente " & ex.Message)
        End Try

        Return retorno

    End Function
    Public Function ChavedeRegistro(ByVal CGC As String,
              Optional ByVal DIAS_PARA_VENCER As Integer = 40, Optional ByVal Cadastro As DateTime = Nothing) As String

        Dim novachave As String = ""

        Try
            'NOVA CHAVE DE 17.1 ----------------------------------------------------------------------------------

            Dim dataconvertida As String = ""
            If IsDate(Cadastro) = False Then
                dataconvertida = FormatDateTime(Date.Now, DateFormat.ShortDate)
            Else
                dataconvertida = FormatDateTime(Cadastro, DateFormat.ShortDate)
            End If

            Dim Cadastrarand As String = ""
            Dim selev As Integer = 0

REFAZERCHAVE:
            For selev = 1 To 10000

                Cadastrarand = Strings.Left(PegaNUmerodeumaString(embaralha_numeros(100, True)), 14)

                If ValidaCNPJ(Cadastrarand.ToString) = True Then

                    Exit For

                End If


            Next

            Dim datadevencimento As String = ""

            datadevencimento = Format(DateAdd("d", DIAS_PARA_VENCER, dataconvertida), "dd/MM/yyyy")

            Dim CAD = datadevencimento + Cadastrarand + dataconvertida + CGC

            Dim CRY As String = ""

            CRY = CriptSenha(CAD)

            Dim NOVACHAVECRY As String = ""
            Dim primeiraparte = (Mid(CRY, 3, 2)) + (Strings.Right(CRY, 2))
            Dim segundaparte = (Strings.Left(CRY, 1)) + (Mid(CRY, 6, 5))
            Dim terceiraparte = (Mid(CRY, 2, 2)) + (Strings.Left(CRY, 5))
            Dim quartaparte = (Mid(CRY, 7, 3)) + (Mid(CRY, 11, 2))
            NOVACHAVECRY = primeiraparte + segundaparte + terceiraparte + quartaparte + "nw"
            IncluiChaveRegistro = New Key.BLL.IncluiChaveRegistroBo()

            Dim jafoiusada As Boolean = False

            jafoiusada = IncluiChaveRegistro.VerificaSeaGUIJafoiUSADA(NOVACHAVECRY)

            If jafoiusada = True Then
                GoTo REFAZERCHAVE
            End If

            novachave = NOVACHAVECRY

            Return novachave

        Catch ex As Exception
            RegistraEvento("Rotina :  ChavedeRegistro " & ex.Message)
        End Try

        Return novachave

    End Function


End Class
