' Passes the Pessoa set in _Pessoa to ExcluirClienteDao and reports a False result or any error as
' ExcluirClienteExceprions.
Imports Key

Public Class ExcluirClienteBo
    Dim _ExcluirCliente As Cadastro.DAL.ExcluirClienteDao
    Public _Pessoa As Entidades.Pessoa
    Function ExcluirCliente() As Boolean
        Try
            _ExcluirCliente = New Cadastro.DAL.ExcluirClienteDao
            _ExcluirCliente._Pessoa = _Pessoa
            Dim _ret As Boolean
            _ret = _ExcluirCliente.ExcluirCliente
            If _ret = False Then
                ' Caught just below and rewrapped with its default message, so the caller sees
                ' only True or an exception.
                Throw New ExcluirClienteExceprions()
            End If
            Return _ret
        Catch ex As Exception
            Throw New ExcluirClienteExceprions(ex.Message())
        Finally
            _ExcluirCliente = Nothing
        End Try
    End Function
End Class
