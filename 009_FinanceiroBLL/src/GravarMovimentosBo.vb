Imports Key.Entidades
Imports Financeiro.DAL

''' <summary>
''' The write Bo classes that 014's sync calls: each hands its entity to a new DAO and, as
''' AdicionarAReceberBo does, returns True or throws its exception type carrying only the message
''' (a False from the DAO included). Finally clears the entity, so set it before every call.
''' </summary>
Friend Module GravacaoBo
    Function Gravar(dao As Func(Of Boolean), falha As Func(Of String, Exception), limpar As Action) As Boolean
        Try
            If dao() Then Return True
            Throw falha(Nothing)
        Catch ex As Exception
            Throw falha(ex.Message)
        Finally
            limpar()
        End Try
    End Function
End Module

Public Class AlterarAPagarBo
    Public _Apagar As Apagar

    Public Function AlterarAPagar() As Boolean
        Return Gravar(Function() New AlterarAPagarDao With {._Apagar = _Apagar}.AlterarAPagar(), Function(m) New AlterarAPagarExceptions(m), Sub() _Apagar = Nothing)
    End Function
End Class

Public Class AlterarAReceberBo
    Public _AReceber As AReceber

    Public Function AlterarAReceber() As Boolean
        Return Gravar(Function() New AlterarAReceberDao With {._Areceber = _AReceber}.AlterarAReceber(), Function(m) New AlterarAReceberExceptions(m), Sub() _AReceber = Nothing)
    End Function
End Class

''' <summary>
''' Throws AdicionarCX_RECEBIDASExceptions, the type its caller in the sync catches.
''' </summary>
Public Class AdicionarCX_PAGASBo
    Public _CX_PAGAS As CX_PAGAS

    Public Function AdicionarCX_PAGAS() As Boolean
        Return Gravar(Function() New AdicionarCX_PAGASDao With {._CX_Pagas = _CX_PAGAS}.AdicionarCX_PAGAS(), Function(m) New AdicionarCX_RECEBIDASExceptions(m), Sub() _CX_PAGAS = Nothing)
    End Function
End Class

Public Class AdicionarCX_RECEBIDASBo
    Public _CX_RECEBIDAS As CX_RECEBIDAS

    Public Function AdicionarCX_RECEBIDAS() As Boolean
        Return Gravar(Function() New AdicionarCX_RECEBIDASDao With {._CX_Recebidas = _CX_RECEBIDAS}.AdicionarCX_RECEBIDAS(), Function(m) New AdicionarCX_RECEBIDASExceptions(m), Sub() _CX_RECEBIDAS = Nothing)
    End Function
End Class

''' <summary>
''' A cash movement (CX_CAIXA), as the sync posts one for each settlement paid in cash.
''' </summary>
Public Class AdicionarCX_CAIXABo
    Public _CX_CAIXA As CX_CAIXA

    Public Function AdicionarCX_CAIXA() As Boolean
        Return Gravar(Function() New AdicionarCX_CAIXADao With {._CX_CAIXA = _CX_CAIXA}.AdicionarCX_CAIXA(), Function(m) New AdicionarCX_CAIXAExceptions(m), Sub() _CX_CAIXA = Nothing)
    End Function
End Class

''' <summary>
''' A safe movement (CX_COFRE), as the sync posts one for each settlement paid into the safe.
''' </summary>
Public Class AdicionarCX_COFREBo
    Public _CX_COFRE As CX_COFRE

    Public Function AdicionarCX_COFRE() As Boolean
        Return Gravar(Function() New AdicionarCX_COFREDao With {._CX_COFRE = _CX_COFRE}.AdicionarCX_COFRE(), Function(m) New AdicionarCX_COFREExceptions(m), Sub() _CX_COFRE = Nothing)
    End Function
End Class
