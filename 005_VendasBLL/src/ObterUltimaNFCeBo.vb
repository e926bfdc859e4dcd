' Gives access to ObterUltimaNFCeDao operations through one shared _ObterUltimaNFCe field.
' ObterUltimaNFCe and TabelaExiste create the DAO, but ObterUltimaNFCe clears the field in
' Finally, while TabelaExiste leaves the DAO in place. The remaining methods use the field as they
' find it, so TabelaExiste must run before them, and calling ObterUltimaNFCe in between makes them
' fail with ObterUltimaNFeExceptions.
Imports System.Data
Imports Vendas.DAL

Public Class ObterUltimaNFCeBo

    Private _ObterUltimaNFCe As ObterUltimaNFCeDao
    ''' <summary>
    ''' Starts at 1 and is overwritten by ObterUltimaNFCe and UltimoNumeradorDisponivel.
    ''' </summary>
    Private ultimaNFCe As Integer = 1
    ''' <summary>
    ''' Public copy of the DAO's ultimoDoc, filled only by DefinirNumeroSequencia and
    ''' UltimoNumeradorDisponivel.
    ''' </summary>
    Public ultimoDoc As Integer = 0

    Public Function ObterUltimaNFCe() As Integer
        Try
            _ObterUltimaNFCe = New ObterUltimaNFCeDao
            ultimaNFCe = _ObterUltimaNFCe.ObterUltimaNFCe
            ' Zero or a negative number counts as failure. The exception is caught below and
            ' replaced by a new ObterUltimaNFCeExceptions built with no arguments, so the DAO's
            ' message is not passed on.
            If ultimaNFCe <= 0 Then
                Throw New ObterUltimaNFCeExceptions
            Else
                Return ultimaNFCe
            End If
        Catch ex As Exception
            Throw New ObterUltimaNFCeExceptions()
        Finally
            _ObterUltimaNFCe = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The DAO created here stays in _ObterUltimaNFCe for the methods below. On error, a fixed
    ''' message replaces whatever the DAO reported.
    ''' </summary>
    Function TabelaExiste() As Boolean
        Dim existe As Boolean = False
        Try
            Try
                _ObterUltimaNFCe = New ObterUltimaNFCeDao
                existe = _ObterUltimaNFCe.TabelaExiste()

            Catch ex As Exception
                Throw New ObterUltimaNFeExceptions("Não Conseguimos criar a tabela de Controle de Sequência de Númeradores para controlar suas NFC-e's")
            End Try
        Finally

        End Try
        Return existe
    End Function
    Function CriarTabelaNFe() As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFCe.CriarTabelaNFe()
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
    Function AdicionaNumeradoresAtabela(Optional Loops As Integer = 10, Optional apartirdDO As Integer = 0) As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFCe.AdicionaNumeradoresAtabela(Loops, apartirdDO)
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
    Function DefinirNumeroSequencia() As Boolean
        Dim conseguiu As Boolean = False
        Try
            conseguiu = _ObterUltimaNFCe.DefinirNumeroSequencia()
            ' This is read even when the DAO call returns False. A positive ultimoDoc returns
            ' True, so False with 57 still gives True, while zero falls back to the DAO's flag.
            ultimoDoc = _ObterUltimaNFCe.ultimoDoc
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
            relacao = _ObterUltimaNFCe.RelacionaTodasNotasFiscais()
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return relacao
    End Function
    Function UltimoNumeradorDisponivel() As Boolean
        Dim conseguiu As Boolean = False
        Try
            conseguiu = _ObterUltimaNFCe.UltimoNumeradorDisponivel()
            ' Both fields take the DAO's ultimoDoc whatever flag the call returned.
            ultimaNFCe = _ObterUltimaNFCe.ultimoDoc
            ultimoDoc = ultimaNFCe
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return conseguiu
    End Function
    Function ExcluirUltimoNumeroNR(numero As String) As Boolean
        Dim existe As Boolean = False
        Try
            existe = _ObterUltimaNFCe.ExcluirUltimoNumeroNR(numero)
        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
    Function ModificoStatusUltimoNUmeroNF(numero As String, status As Integer) As Boolean
        Dim existe As Boolean = False
        Try
            ' Forwards to ModificoStatusUltimoNUmeroNFC, the NFC variant, despite this method's
            ' name.
            existe = _ObterUltimaNFCe.ModificoStatusUltimoNUmeroNFC(numero, status)

        Catch ex As Exception
            Throw New ObterUltimaNFeExceptions(ex.Message)
        End Try
        Return existe
    End Function
End Class
