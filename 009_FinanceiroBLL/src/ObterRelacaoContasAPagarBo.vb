' Forwards 29 filter arguments for the payables listing to ObterRelacaoContasAPagarDao and returns
' its DataTable unchanged. The DAO is created per call and released in Finally. Both a Nothing
' table and any thrown exception reach callers as ObterRelacaoContasAReceberExceptions, which
' carries only the message text.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterRelacaoContasAPagarBo

    Private _ObterRelacaoContasAPagar As ObterRelacaoContasAPagarDao
    Dim relacaoContasAPagar As New DataTable

    Public Function ObterRelacaoContasAPagar(Optional CCLifor As Integer = 0, Optional NClifor As String = "", Optional Doc As String = "", Optional dInicio As Date? = Nothing, Optional dTFim As Date? = Nothing, Optional CConta As Integer = 0, Optional NConta As String = "", Optional TDoc As String = "", Optional Vencidas As Boolean? = Nothing, Optional AVencer As Boolean? = Nothing, Optional VencemHoje As Boolean? = Nothing, Optional Valor As Double = 0, Optional Bco As String = "", Optional Origem2 As String = "", Optional CPFCNPJ As String = "", Optional IE As String = "", Optional NNumero As String = "", Optional Saldo As Double = 0, Optional porOnde As String = "DVenc", Optional ID As Integer = 0, Optional ComRemessa As Boolean? = Nothing, Optional Cbanco As Integer = 0, Optional Exceto As String = "", Optional ContaAG As Boolean = False, Optional CContaAG As String = "", Optional Origem1 As String = "", Optional pegarLeft As Boolean = True, Optional sCCusto As Integer = 0, Optional sooinicio As Boolean = False) As DataTable


        Try
            _ObterRelacaoContasAPagar = New ObterRelacaoContasAPagarDao
            ' Vencidas, AVencer, VencemHoje and ComRemessa are Boolean? and default to Nothing, so
            ' the DAO receives three states each, not two. pegarLeft defaults to True and porOnde
            ' to "DVenc". All are positional, so the order must match the DAO signature exactly.
            relacaoContasAPagar = _ObterRelacaoContasAPagar.ObterRelacaoContasAPagar(CCLifor, NClifor, Doc, dInicio, dTFim, CConta, NConta, TDoc, Vencidas, AVencer, VencemHoje, Valor, Bco, Origem2, CPFCNPJ, IE, NNumero, Saldo, porOnde, ID, ComRemessa, Cbanco, Exceto, ContaAG, CContaAG, Origem1, pegarLeft, sCCusto, sooinicio)

            ' Throwing inside the Try sends this to the Catch, which builds a new exception of the
            ' same type from its message.
            If relacaoContasAPagar Is Nothing Then
                Throw New ObterRelacaoContasAReceberExceptions()
            End If

            Return relacaoContasAPagar

        Catch ex As Exception
            Throw New ObterRelacaoContasAReceberExceptions(ex.Message)

        Finally
            _ObterRelacaoContasAPagar = Nothing
        End Try

    End Function

End Class
