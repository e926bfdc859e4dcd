' Forwards 29 filters for the received-bills listing to ObterrelacaoContasRecebidasDao and returns
' its DataTable. A new DAO is used per call and cleared in Finally. Both a Nothing table and any
' exception reach callers as ObterRelacaoContasRecebidasExceptios with only the message.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterrelacaoContasRecebidasBo

    Private _ObterrelacaoContasRecebidas As ObterrelacaoContasRecebidasDao
    Dim relacaoContasRecebidas As New DataTable

    ''' <summary>
    ''' Vencidas, AVencer, VencemHoje, ComRemessa, tipoBCO and _Removejuro are Boolean? and default
    ''' to Nothing, so omitting them differs from passing False. Origem1 is last and defaults to an
    ''' empty string.
    ''' </summary>
    Public Function ObterrelacaoContasRecebidas(Optional CCLifor As Integer = 0, Optional NClifor As String = "", Optional Doc As String = "", Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional CConta As Integer = 0, Optional NConta As String = "", Optional TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional Bco As String = "", Optional Origem2 As String = "", Optional CPFCNPJ As String = "", Optional IE As String = "", Optional NNumero As String = "", Optional Saldo As Double = 0, Optional porOnde As String = "DVenc", Optional ID As Integer = 0, Optional ComRemessa As Boolean? = Nothing, Optional Cbanco As Integer = 0, Optional Exceto As String = "", Optional tipoBCO As Boolean? = Nothing, Optional _Removejuro As Boolean? = Nothing, Optional ContaAG As Boolean = False, Optional CContaAG As String = "", Optional CCusto As Integer = 0, Optional Origem1 As String = "") As DataTable

        Try
            _ObterrelacaoContasRecebidas = New ObterrelacaoContasRecebidasDao
            ' These arguments are matched by position. Many adjacent ones share a type (String,
            ' Integer or Boolean?), so a reorder would compile and silently misroute filters.
            relacaoContasRecebidas = _ObterrelacaoContasRecebidas.ObterrelacaoContasRecebidas(CCLifor, NClifor, Doc, dInicio, dTFim, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, Valor, Bco, Origem2, CPFCNPJ, IE, NNumero, Saldo, porOnde, ID, ComRemessa, Cbanco, Exceto, tipoBCO, _Removejuro, ContaAG, CContaAG, CCusto, Origem1)

            ' A Nothing table throws inside the Try, and the Catch below rewraps it as the same
            ' exception type.
            If relacaoContasRecebidas Is Nothing Then
                Throw New ObterRelacaoContasRecebidasExceptios()
            End If

            Return relacaoContasRecebidas

        Catch ex As Exception
            Throw New ObterRelacaoContasRecebidasExceptios(ex.Message)

        Finally
            _ObterrelacaoContasRecebidas = Nothing
        End Try

    End Function

End Class
