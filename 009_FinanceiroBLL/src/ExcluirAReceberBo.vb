' Deletes the caller-set _Areceber entity through ExcluirAReceberDao, in a blocking form and an
' awaitable form. Unlike the add business objects, both return the DAO's Boolean unchanged, so
' False reaches the caller. Only a thrown error becomes ExcluirAreceberExceptions, carrying just
' its message.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirAReceberBo

    ''' <summary>
    ''' Both methods clear this in Finally, so assign it again before every call.
    ''' </summary>
    Public _Areceber As AReceber
    Private _ExcluirAReceber As ExcluirAReceberDao


    Public Function ExcluirAReceber() As Boolean
        Try

            _ExcluirAReceber = New ExcluirAReceberDao
            _ExcluirAReceber._Areceber = _Areceber
            Dim r As Boolean = _ExcluirAReceber.ExcluirAReceber
            Return r
        Catch ex As Exception

            Throw New ExcluirAreceberExceptions(ex.Message)
        Finally
            _Areceber = Nothing
            _ExcluirAReceber = Nothing
        End Try
    End Function
    Public Async Function ExcluirAReceberAssinc() As Task(Of Boolean)
        Try

            _ExcluirAReceber = New ExcluirAReceberDao
            _ExcluirAReceber._Areceber = _Areceber
            ' Awaiting inside Try keeps errors from the DAO's task in this Catch and holds Finally
            ' back until the task ends.
            Dim r As Boolean = Await _ExcluirAReceber.ExcluirAReceberAsinc
            Return r
        Catch ex As Exception

            Throw New ExcluirAreceberExceptions(ex.Message)
        Finally
            _Areceber = Nothing
            _ExcluirAReceber = Nothing
        End Try
    End Function

End Class
