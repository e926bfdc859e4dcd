Imports Key.Entidades
Imports Financeiro.DAL

''' <summary>
''' The write Bo classes that 014's sync calls: each hands its entity to a new DAO and, as
''' AdicionarAReceberBo does, returns True or throws its exception type carrying only the message
''' (a False from the DAO included). Finally clears the entity, so set it before every call.
''' </summary>
Friend Module GravacaoBo
    Function Gravar(dao As Func(Of Boolean), falha As Func(Of String, Exception)) As Boolean
        Try
            If dao() Then Return True
            Throw falha(Nothing)
        Catch ex As Exception
            Throw falha(ex.Message)
        End Try
    End Function
End Module

Public Class AlterarAPagarBo
    Public _Apagar As Apagar

    Public Function AlterarAPagar() As Boolean
        Try
            Dim dao As New AlterarAPagarDao With {._Apagar = _Apagar}
            Return Gravar(AddressOf dao.AlterarAPagar, Function(m) New AlterarAPagarExceptions(m))
        Finally
            _Apagar = Nothing
        End Try
    End Function
End Class

Public Class AlterarAReceberBo
    Public _AReceber As AReceber

    Public Function AlterarAReceber() As Boolean
        Try
            Dim dao As New AlterarAReceberDao With {._Areceber = _AReceber}
            Return Gravar(AddressOf dao.AlterarAReceber, Function(m) New AlterarAReceberExceptions(m))
        Finally
            _AReceber = Nothing
        End Try
    End Function
End Class

''' <summary>
''' Throws AdicionarCX_RECEBIDASExceptions, the type its caller in the sync catches.
''' </summary>
Public Class AdicionarCX_PAGASBo
    Public _CX_PAGAS As CX_PAGAS

    Public Function AdicionarCX_PAGAS() As Boolean
        Try
            Dim dao As New AdicionarCX_PAGASDao With {._CX_Pagas = _CX_PAGAS}
            Return Gravar(AddressOf dao.AdicionarCX_PAGAS, Function(m) New AdicionarCX_RECEBIDASExceptions(m))
        Finally
            _CX_PAGAS = Nothing
        End Try
    End Function
End Class

Public Class AdicionarCX_RECEBIDASBo
    Public _CX_RECEBIDAS As CX_RECEBIDAS

    Public Function AdicionarCX_RECEBIDAS() As Boolean
        Try
            Dim dao As New AdicionarCX_RECEBIDASDao With {._CX_Recebidas = _CX_RECEBIDAS}
            Return Gravar(AddressOf dao.AdicionarCX_RECEBIDAS, Function(m) New AdicionarCX_RECEBIDASExceptions(m))
        Finally
            _CX_RECEBIDAS = Nothing
        End Try
    End Function
End Class

''' <summary>
''' A cash movement (CX_CAIXA), as the sync posts one for each settlement paid in cash.
''' </summary>
Public Class AdicionarCX_CAIXABo
    Public _CX_CAIXA As CX_CAIXA

    Public Function AdicionarCX_CAIXA() As Boolean
        Try
            Dim dao As New AdicionarCX_CAIXADao With {._CX_CAIXA = _CX_CAIXA}
            Return Gravar(AddressOf dao.AdicionarCX_CAIXA, Function(m) New AdicionarCX_CAIXAExceptions(m))
        Finally
            _CX_CAIXA = Nothing
        End Try
    End Function
End Class

''' <summary>
''' A safe movement (CX_COFRE), as the sync posts one for each settlement paid into the safe.
''' </summary>
Public Class AdicionarCX_COFREBo
    Public _CX_COFRE As CX_COFRE

    Public Function AdicionarCX_COFRE() As Boolean
        Try
            Dim dao As New AdicionarCX_COFREDao With {._CX_COFRE = _CX_COFRE}
            Return Gravar(AddressOf dao.AdicionarCX_COFRE, Function(m) New AdicionarCX_COFREExceptions(m))
        Finally
            _CX_COFRE = Nothing
        End Try
    End Function
End Class
