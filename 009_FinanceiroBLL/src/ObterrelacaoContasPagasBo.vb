' Forwards 29 filters for the paid-bills listing to ObterrelacaoContasPagasDao and returns its
' DataTable. The DAO is created per call and cleared in Finally. A Nothing table or any exception
' reaches callers as ObterrelacaoContasPagasExCeptions that carries only the message.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterrelacaoContasPagasBo

    Private _ObterrelacaoContasPagas As ObterrelacaoContasPagasDao
    Dim relacaoContasPagas As New DataTable

    ''' <summary>
    ''' The Boolean? filters (Vencidas, AVencer, VencemHoje, ComRemessa, tipoBCO, _Removejuro)
    ''' default to Nothing, giving the DAO a third "not given" state. naOrdem defaults to "Dmov" and
    ''' porOnde to "DVenc".
    ''' </summary>
    Public Function ObterrelacaoContasPagas(Optional CCLifor As Integer = 0, Optional NClifor As String = "", Optional Doc As String = "", Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional CConta As Integer = 0, Optional NConta As String = "", Optional TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional Bco As String = "", Optional Origem2 As String = "", Optional CPFCNPJ As String = "", Optional IE As String = "", Optional NNumero As String = "", Optional Saldo As Double = 0, Optional porOnde As String = "DVenc", Optional ID As Integer = 0, Optional ComRemessa As Boolean? = Nothing, Optional Cbanco As Integer = 0, Optional Exceto As String = "", Optional tipoBCO As Boolean? = Nothing, Optional _Removejuro As Boolean? = Nothing, Optional ContaAG As Boolean = False, Optional CContaAG As String = "", Optional CCUsto As Integer = 0, Optional naOrdem As String = "Dmov") As DataTable

        Try
            _ObterrelacaoContasPagas = New ObterrelacaoContasPagasDao
            ' The call is positional and ends with CCUsto then naOrdem, unlike the receipts
            ' version, which ends with Origem1. Keep each order matched to its own DAO.
            relacaoContasPagas = _ObterrelacaoContasPagas.ObterrelacaoContasPagas(CCLifor, NClifor, Doc, dInicio, dTFim, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, Valor, Bco, Origem2, CPFCNPJ, IE, NNumero, Saldo, porOnde, ID, ComRemessa, Cbanco, Exceto, tipoBCO, _Removejuro, ContaAG, CContaAG, CCUsto, naOrdem)

            If relacaoContasPagas Is Nothing Then
                Throw New ObterrelacaoContasPagasExCeptions()
            End If

            Return relacaoContasPagas

        Catch ex As Exception
            Throw New ObterrelacaoContasPagasExCeptions(ex.Message)

        Finally
            _ObterrelacaoContasPagas = Nothing
        End Try

    End Function

End Class
