' Wraps ObterRelacaoContasAReceberDao in three entry points: a filtered listing with 35 optional
' arguments, a single-record lookup by id, and an awaitable form of that lookup. All three share
' the DAO field and the relacaoContasAReceber field. Each creates a new DAO, stores the result in
' the table field, and clears the DAO in Finally. A Nothing table or any failure surfaces as
' ObterRelacaoContasAReceberExceptions with only the message. Because the fields are shared, the
' table field always holds whichever call finished last.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterRelacaoContasAReceberBo

    Private _ObterRelacaoContasAReceber As ObterRelacaoContasAReceberDao
    Dim relacaoContasAReceber As New DataTable

    ''' <summary>
    ''' trazersuframa defaults to Nothing, but precisamente, though also Boolean?, defaults to
    ''' False. Callers that omit them therefore send different states. verBloqueados defaults to
    ''' True and aOrdem to 0.
    ''' </summary>
    Public Function ObterRelacaoContasAReceber(Optional CCLifor As Integer = 0, Optional NClifor As String = "", Optional Doc As String = "", Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional CConta As Integer = 0, Optional NConta As String = "", Optional TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional Bco As String = "", Optional Origem2 As String = "", Optional CPFCNPJ As String = "", Optional IE As String = "", Optional NNumero As String = "", Optional Saldo As Double = 0, Optional porOnde As String = "DVenc", Optional ID As Integer = 0, Optional ComRemessa As Boolean? = Nothing, Optional Cbanco As Integer = 0, Optional Exceto As String = "", Optional ContaAG As Boolean = False, Optional CContaAG As String = "", Optional Origem1 As String = "", Optional pegarLeft As Boolean = True, Optional sCCusto As Integer = 0, Optional nsecBoleto As Integer = 0, Optional CVend As Integer = 0, Optional aOrdem As Integer = 0, Optional verBloqueados As Boolean = True, Optional sooinicio As Boolean = False, Optional trazersuframa As Boolean? = Nothing, Optional precisamente As Boolean? = False) As DataTable


        Try
            _ObterRelacaoContasAReceber = New ObterRelacaoContasAReceberDao
            relacaoContasAReceber = _ObterRelacaoContasAReceber.ObterRelacaoContasAReceber(CCLifor, NClifor, Doc, dInicio, dTFim, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, Valor, Bco, Origem2, CPFCNPJ, IE, NNumero, Saldo, porOnde, ID, ComRemessa, Cbanco, Exceto, ContaAG, CContaAG, Origem1, pegarLeft, sCCusto, nsecBoleto, CVend, aOrdem, verBloqueados, sooinicio, trazersuframa, precisamente)

            If relacaoContasAReceber Is Nothing Then
                Throw New ObterRelacaoContasAReceberExceptions()
            End If

            Return relacaoContasAReceber

        Catch ex As Exception
            Throw New ObterRelacaoContasAReceberExceptions(ex.Message)

        Finally
            _ObterRelacaoContasAReceber = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Looks up one receivable by idConta through the DAO's ObterContaAReceber, with the same
    ''' Nothing check and message-only wrapping as the listing above.
    ''' </summary>
    Public Function ObterContasAReceBer(idConta As Integer) As DataTable

        Try
            _ObterRelacaoContasAReceber = New ObterRelacaoContasAReceberDao
            relacaoContasAReceber = _ObterRelacaoContasAReceber.ObterContaAReceber(idConta)

            If relacaoContasAReceber Is Nothing Then
                Throw New ObterRelacaoContasAReceberExceptions()
            End If

            Return relacaoContasAReceber

        Catch ex As Exception
            Throw New ObterRelacaoContasAReceberExceptions(ex.Message)

        Finally
            _ObterRelacaoContasAReceber = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns a Task that faults with ObterRelacaoContasAReceberExceptions on a Nothing table or
    ''' any failure, since exceptions after the Await are caught inside this async method.
    ''' </summary>
    Public Async Function ObterContasAReceBerAsinc(idConta As Integer) As Task(Of DataTable)

        Try
            _ObterRelacaoContasAReceber = New ObterRelacaoContasAReceberDao

            ' The lambda reads the field when the task runs. Finally executes only after the Await
            ' completes, so within one call the field is not cleared before the DAO is used.
            relacaoContasAReceber = Await Task.Run(Function() _ObterRelacaoContasAReceber.ObterContaAReceberAssinc(idConta))

            If relacaoContasAReceber Is Nothing Then
                Throw New ObterRelacaoContasAReceberExceptions
            End If

            Return relacaoContasAReceber

        Catch ex As Exception
            Throw New ObterRelacaoContasAReceberExceptions(ex.Message)

        Finally
            _ObterRelacaoContasAReceber = Nothing
        End Try

    End Function

End Class
