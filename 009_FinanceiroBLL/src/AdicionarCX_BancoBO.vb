' Offers a blocking and an awaitable way to hand the caller-set _CX_BANCO entity to
' AdicionarCX_BancoDao. Each returns True or throws AdicionarCX_CAIXAExceptions, since the throw
' for False is caught and rewrapped by its own Catch. Both clear _CX_BANCO and the DAO in Finally,
' so the entity must be assigned again before every call.
Imports Key.Entidades
Imports Financeiro.DAL
Public Class AdicionarCX_BancoBO
    Private _novoCaixa_Banco As AdicionarCX_BancoDao
    Public _CX_BANCO As CX_BANCO

    Public Function AdicionarCX_BANCO() As Boolean

        Try
            _novoCaixa_Banco = New AdicionarCX_BancoDao
            _novoCaixa_Banco._CX_BANCO = _CX_BANCO
            Dim r As Boolean = _novoCaixa_Banco.AdicionarCX_BANCO
            If r = False Then
                Throw New AdicionarCX_CAIXAExceptions
            End If
            Return r
        Catch ex As Exception
            Throw New AdicionarCX_CAIXAExceptions(ex.Message)
        Finally
            _CX_BANCO = Nothing
            _novoCaixa_Banco = Nothing
        End Try

    End Function
    ''' <summary>
    ''' The Await sits inside Try, so an error from the DAO's task reaches the Catch, and Finally
    ''' runs only after that task has finished.
    ''' </summary>
    Public Async Function AdicionarCX_BANCOAssinc() As Task(Of Boolean)

        Try
            _novoCaixa_Banco = New AdicionarCX_BancoDao
            _novoCaixa_Banco._CX_BANCO = _CX_BANCO
            Dim r As Boolean = Await _novoCaixa_Banco.AdicionarCX_BANCOAssinc
            ' Same path as the blocking method: this throw lands in the Catch below and leaves as
            ' a new instance that carries the default message.
            If r = False Then
                Throw New AdicionarCX_CAIXAExceptions
            End If
            Return r
        Catch ex As Exception
            Throw New AdicionarCX_CAIXAExceptions(ex.Message)
        Finally
            _CX_BANCO = Nothing
            _novoCaixa_Banco = Nothing
        End Try

    End Function


End Class
