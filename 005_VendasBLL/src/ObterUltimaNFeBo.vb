' Exposes ObterUltimaNFeDao operations through one DAO kept in _ObterUltimaNFe. ObterUltimaNFe
' creates its own DAO and sets the field back to Nothing; TabelaExiste creates one and leaves it
' there. CriarTabelaNFe, AdicionaNumeradoresAtabela, DefinirNumeroSequencia and the remaining
' methods use the field as is, so TabelaExiste has to come first. Every error leaves as
' ObterUltimaNFeExceptions.
Imports System.Data
Imports Vendas.DAL

Public Class ObterUltimaNFeBo

    Private _ObterUltimaNFe As ObterUltimaNFeDao
    ''' <summary>
    ''' Begins at 1; ObterUltimaNFe and UltimoNumeradorDisponivel replace it.
    ''' </summary>
    Private ultimaNFe As Integer = 1
    ''' <summary>
    ''' Set from the DAO's ultimoDoc by DefinirNumeroSequencia and UltimoNumeradorDisponivel, and 0
    ''' until one of them runs.
    ''' </summary>
    Public ultimoDoc As Integer = 0

    Public Function ObterUltimaNFe() As Integer
        Try
            _ObterUltimaNFe = New ObterUltimaNFeDao
            ultimaNFe = _ObterUltimaNFe.ObterUltimaNFe
            ' A result of 0 or below is treated as failure. Once caught below, it is rethrown with
            ' the message of this first exception.
            If ultimaNFe <= 0 Then
                Throw New ObterUltimaNFeExceptions
            Else
                Return ultimaNFe
            End If
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        Finally
            _ObterUltimaNFe = Nothing
        End Try
    End Function
    Function TabelaExiste() As Boolean
        Dim existe As Boolean = False
        Try
            Try
                _ObterUltimaNFe = New ObterUltimaNFeDao
                existe = _ObterUltimaNFe.TabelaExiste()

            Catch ex As Exception
                ' A fixed message is used here, so whatever the DAO reported is lost.
                Throw New ObterUltimaNFeExceptions("Não Conseguimos criar a tabela de Controle de Sequência de Númeradores para controlar suas NF-e's")
            End Try
        Finally

        End Try
        Return existe
    End Function
    Function CriarTabelaNFe() As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFe.CriarTabelaNFe()
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
    Function AdicionaNumeradoresAtabela(Optional Loops As Integer = 10, Optional apartirdDO As Integer = 0) As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFe.AdicionaNumeradoresAtabela(Loops, apartirdDO)
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
    Function DefinirNumeroSequencia() As Boolean
        Dim conseguiu As Boolean = False
        Try
            conseguiu = _ObterUltimaNFe.DefinirNumeroSequencia()
            ultimoDoc = _ObterUltimaNFe.ultimoDoc
            ' A positive ultimoDoc overrides the DAO's flag. False with ultimoDoc 12 returns True,
            ' while ultimoDoc 0 returns the flag as given.
            If ultimoDoc > 0 Then
                Return True
            End If
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return conseguiu
    End Function
    Function RelacionaTodasNotasFiscais() As DataTable
        Dim relacao As New DataTable
        Try
            relacao = _ObterUltimaNFe.RelacionaTodasNotasFiscais()
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return relacao
    End Function
    Function UltimoNumeradorDisponivel() As Boolean
        Dim conseguiu As Boolean = False
        Try
            conseguiu = _ObterUltimaNFe.UltimoNumeradorDisponivel()
            ' The value is copied into both fields regardless of the returned flag.
            ultimaNFe = _ObterUltimaNFe.ultimoDoc
            ultimoDoc = ultimaNFe
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return conseguiu
    End Function
    Function ExcluirUltimoNumeroNR(numero As String) As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFe.ExcluirUltimoNumeroNR(numero)
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
    Function ModificoStatusUltimoNUmeroNF(numero As String, status As Integer) As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFe.ModificoStatusUltimoNUmeroNF(numero, status)

        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
End Class
