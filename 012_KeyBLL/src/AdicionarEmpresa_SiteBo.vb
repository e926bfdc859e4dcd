' Business-layer wrappers that create a new DAO object on each call, pass their arguments to it
' and return the DAO's Boolean or String result. AdicionarEmpresa_SiteBo has two forms each of
' client registration and key recording. The parameterless overloads read the public fields, which
' callers must fill first, while the other overloads take the values as arguments. Its exceptions
' are rethrown unchanged. Apart from the GUID check, the methods of the other four classes turn
' both a False result and any DAO exception into a class-specific exception, so a normal return
' from them is True. Those classes clear their DAO field in Finally, so no DAO object is kept
' between calls.
Imports Key.DAL
Imports Key.Entidades

Public Class AdicionarEmpresa_SiteBo
    ''' <summary>
    ''' Holds the result of the latest DAO call; each method resets it to False before calling the
    ''' DAO.
    ''' </summary>
    Dim _retvalor As Boolean = False
    Dim _dlinha As DataRow = Nothing

    ''' <summary>
    ''' Receives the key the DAO produced after the parameterless BLLCadastrarChave runs; the
    ''' overload that takes arguments does not update it.
    ''' </summary>
    Public strChave As String
    ''' <summary>
    ''' The fields from here down are the inputs of the parameterless overloads: BLLCadastraCliente
    ''' reads the client data, and BLLCadastrarChave reads _cnpj, the date and period fields, _Dias
    ''' and _strCOMANDOdeRerotno.
    ''' </summary>
    Public _cnpj As String
    Public _trato As String
    Public _ID As String

    Public _Ende As String
    Public _Cid As String
    Public _Bair As String
    Public _UF As String
    Public _NCLIFOR As String
    Public _fant As String
    Public _Fone As String
    Public _DINSTAL As String
    Public _Bloqueado As String
    Public _dVenc As String
    Public _expira As String
    Public _concluido_periodo As String
    Public _Dias As String
        Public _strCOMANDOdeRerotno As String

        Dim sCnpj As String = ""
    Dim sTrato As String = ""
    Dim _novo As AdicionarEmpresaSiteDao

    Public Function BLLCadastraCliente() As Boolean
        _retvalor = False
        Try

            _novo = New AdicionarEmpresaSiteDao()
            ' The argument order differs from the field order above (_Fone comes before _trato),
            ' matching the order Cadastra_Cliente takes.
            _retvalor = (_novo.Cadastra_Cliente(_ID, _cnpj, _Ende, _Cid, _Bair, _UF, _NCLIFOR, _Fone, _trato, _DINSTAL, _Bloqueado))

        Catch ex As Exception
            ' Rethrows with the original stack trace; Finally is empty, so a failure reaches the
            ' caller with nothing to undo.
            Throw
        Finally
        End Try
        Return _retvalor
    End Function
    Public Function BLLCadastraCliente(ID As String, CNPJ As String,
                                       Ende As String, Cid As String, Bair As String,
                                       UF As String, NCLIFOR As String, Fone As String,
                                       Trato As String, DINSTAL As String, bloqueado As String) As Boolean
        _retvalor = False
        Try

            _novo = New AdicionarEmpresaSiteDao()
            _retvalor = _novo.Cadastra_Cliente(ID, CNPJ, Ende, Cid, Bair, UF, NCLIFOR, Fone, Trato, DINSTAL, bloqueado)

        Catch ex As Exception
            Throw
        Finally
        End Try
        Return _retvalor
    End Function
    Public Function BLLCadastrarChave() As Boolean
        _retvalor = False
        Try

            _novo = New AdicionarEmpresaSiteDao()
            _retvalor = (_novo.Grava_Chave(_cnpj, _dVenc, _expira, _concluido_periodo, _Dias, _strCOMANDOdeRerotno))
            ' This line runs only if Grava_Chave returns without throwing, so after a failure
            ' strChave keeps its previous value.
            Me.strChave = _novo.strChave
        Catch ex As Exception
            Throw
        Finally
        End Try

        Return _retvalor
    End Function
    Public Function BLLCadastrarChave(Cnpj As String, dVenc As String,
                                      expira As String, concluido_periodo As String, Dias As String,
                                      strCOMANDOdeRerotno As String) As Boolean
        _retvalor = False
        Try

            _novo = New AdicionarEmpresaSiteDao()
            ' Sets the DAO's own fields before the call and also passes the same values as
            ' arguments; Dias is passed only as an argument.
            With _novo
                ._cnpj = Cnpj
                ._dvenc = dVenc
                ._concluido_periodo = concluido_periodo
                ._strCOMANDOdeRerotno = strCOMANDOdeRerotno
                ._expira = expira
            End With

            _retvalor = _novo.Grava_Chave(Cnpj, dVenc, expira, concluido_periodo, Dias, strCOMANDOdeRerotno)
        Catch ex As Exception
            Throw
        Finally
        End Try
        Return _retvalor
    End Function
    Public Function Gerar(strCnpj As String, strTipo As String, blGravar As Boolean,
                            cFant As String, cEnde As String, cBair As String,
                            cUF As String, cCid As String, cFone As String) As String
        Dim retorno As String = ""
        Try
            _novo = New AdicionarEmpresaSiteDao
            ' Reads and writes no instance field except _novo and returns the DAO's string
            ' unchanged.
            retorno = _novo.Gerar(strCnpj, strTipo, blGravar, cFant, cEnde, cBair, cUF, cCid, cFone)
        Catch ex As Exception
            Throw
        Finally
        End Try
        Return retorno
    End Function
End Class

Public Class IncluiChaveRegistroBo
    Dim _novaChave As IncluiChaveRegistroDao
    Public Function IncluirChaveDeRegistroBo(ByVal Ativo As String, ByVal Senha As String, ByVal CClifor As String, ByVal Dvenc As String, ByVal Dcad As String, ByVal _001 As String) As Boolean
        Try
            _novaChave = New IncluiChaveRegistroDao()
            Dim intResposta As Boolean = _novaChave.IncluirChaveDeRegistroDao(Ativo, Senha, CClifor, Dvenc, Dcad, _001)
            ' The Catch below intercepts this Throw and raises a new instance of the same type, so
            ' a False result and a DAO exception both reach the caller as
            ' ErroIncluirChavedeRegistroExceptions, without the original exception attached.
            If Not intResposta Then Throw New ErroIncluirChavedeRegistroExceptions()
            Return intResposta
        Catch ex As Exception

            Throw New ErroIncluirChavedeRegistroExceptions()

        Finally
            _novaChave = Nothing
        End Try
    End Function
    Public Function VerificaSeaGUIJafoiUSADA(ByVal chave As String) As Boolean

        Try
            _novaChave = New IncluiChaveRegistroDao()
            Dim intResposta As Boolean = _novaChave.VerificaSeaGUIJafoi(chave)
            ' Only a True result is returned explicitly. When the DAO reports False, execution
            ' falls off the end and the function returns the Boolean default, False. Unlike the
            ' inclusion method, a False result here raises nothing.
            If Not intResposta Then
            Else
                Return intResposta
            End If

        Catch ex As Exception

            Throw New ErroIncluirChavedeRegistroExceptions()
        Finally
            _novaChave = Nothing
        End Try

    End Function
    'Verifica se ja foi USADA
End Class
Public Class IncluirKey_EmpresaBo
    Dim _novaEmpresa As IncluirKey_EmpresaDao
    Public Function IncluirKey_Empresa(ByVal NEmpr As String, ByVal Fant As String, ByVal [End] As String, ByVal Bair As String, ByVal Cid As String, _
                                       ByVal UF As String, ByVal Cep As String, ByVal Fone As String, ByVal CGC As String, _
                                       ByVal IE As String, ByVal CCid As String, Optional ByVal Alterar As Boolean = False,
                                       Optional ByVal CRT As String = "1",
                                       Optional email As String = "",
                                       Optional CCusto As Integer = 1
                                       ) As Boolean
        Try
            _novaEmpresa = New IncluirKey_EmpresaDao()
            ' A fixed 1 is passed as the first DAO argument, ahead of the caller's values. When
            ' omitted, Alterar, CRT, email and CCusto default to False, "1", "" and 1.
            Dim intResposta As Boolean = _novaEmpresa.IncluirKey_Empresa(1, _
                                                                         NEmpr, Fant, [End], Bair, Cid, UF, Cep, Fone, CGC, IE, _
                                                                         CCid, Alterar, CRT,
                                                                         email, CCusto)
            If Not intResposta Then Throw New IncluirKey_EmpresaExceptions()
            Return intResposta
        Catch ex As Exception
            Throw New IncluirKey_EmpresaExceptions()
        Finally
            _novaEmpresa = Nothing
        End Try
    End Function

End Class
Public Class IncluirKey_PERMISBo
    Dim _novaChave As IncluirKey_PERMISDao
    Public Function IncluirKey_PERMIS(ByVal CModulo As Integer, ByVal CUsuario As Integer, Optional ByVal Chave As String = "", Optional ByVal status As Boolean = False) As Boolean
        Try
            _novaChave = New IncluirKey_PERMISDao()
            Dim intResposta As Boolean = _novaChave.IncluirKey_PERMIS(CModulo, CUsuario, Chave, status)
            ' Raises IncluirKey_SysExceptions, the same type IncluirKey_SysBo raises, so a catcher
            ' cannot tell the two sources apart by type.
            If Not intResposta Then Throw New IncluirKey_SysExceptions()
            Return intResposta
        Catch ex As Exception
            Throw New IncluirKey_SysExceptions()
        Finally
            _novaChave = Nothing
        End Try
    End Function

End Class
Public Class IncluirKey_SysBo
    Dim _novaChave As IncluirKey_SysDao
    Public Function IncluirKey_Sys(ByVal Chave As Int32, ByVal Nome As String, ByVal Valor As String, ByVal Desab As Boolean) As Boolean
        Try
            _novaChave = New IncluirKey_SysDao()
            Dim intResposta As Boolean = _novaChave.IncluirKey_Sys(Chave, Nome, Valor, Desab)
            ' As in the other wrappers, the Catch replaces both this exception and any DAO
            ' exception with a new IncluirKey_SysExceptions.
            If Not intResposta Then Throw New IncluirKey_SysExceptions()
            Return intResposta
        Catch ex As Exception
            Throw New IncluirKey_SysExceptions()
        Finally
            _novaChave = Nothing
        End Try
    End Function

End Class
