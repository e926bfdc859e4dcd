' Hands the caller-set _AReceber entity to AdicionarAReceberDao and turns a False result or any
' DAO error into AdicionarAReceberExceptions, so only True is ever returned.
Imports Key.Entidades
Imports Financeiro.DAL
Public Class AdicionarAReceberBo
    Private _novoAreceber As AdicionarAReceberDao


    ''' <summary>
    ''' Must be assigned before every call, because Finally clears it; a second call without
    ''' reassigning hands Nothing to the DAO.
    ''' </summary>
    Public _AReceber As AReceber
    Public Function AdicionarAReceber() As Boolean

        Try


            _novoAreceber = New AdicionarAReceberDao
            _novoAreceber._Areceber = _AReceber
            Dim r As Boolean = _novoAreceber.AdicionarAReceber
            If r = False Then
                Throw New AdicionarAReceberExceptions
            End If
            Return r
        Catch ex As Exception
            Throw New AdicionarAReceberExceptions(ex.Message)
        Finally
            _AReceber = Nothing
            _novoAreceber = Nothing
        End Try

    End Function
End Class
