' Forwards 16 optional filters (dates, flag, bank, value, party and id fields) to
' ObterRelacaoCX_CartaoDao and returns its DataTable. The DAO exists only for the call and is
' cleared in Finally. A Nothing table throws ObterRelacaoCX_BancoExceptions, which the Catch turns
' into ObterClientesVencidosExceptions holding its message.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterRelacaoCX_CartaoBo

    Private _ObterRelacaoCX_Cartao As ObterRelacaoCX_CartaoDao
    Dim dadosResultado As New DataTable

    Public Function ObterRelacaoCX_Cartao(Optional Origem As String = "", Optional NBCO As String = "", Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional NBand As String = "", Optional CBand As Integer = 0, Optional Valor As Double = 0, Optional DCompBco As Date? = Nothing, Optional COmp As Boolean? = Nothing, Optional CCLifor As Integer = 0, Optional NClifor As String = "", Optional OBS As String = "", Optional ID As Integer = 0, Optional porOnde As String = "DVenc", Optional cbco As Integer = 0) As DataTable


        Try
            _ObterRelacaoCX_Cartao = New ObterRelacaoCX_CartaoDao
            ' NBCO (a String) and cbco (an Integer) sit at opposite ends of the list. The order
            ' here must stay aligned with the DAO's parameters, since nothing renames them.
            dadosResultado = _ObterRelacaoCX_Cartao.ObterRelacaoCX_Cartao(Origem, NBCO, Doc, dtInicio, dtFim, NBand, CBand, Valor, DCompBco, COmp, CCLifor, NClifor, OBS, ID, porOnde, cbco)

            If dadosResultado Is Nothing Then
                Throw New ObterRelacaoCX_BancoExceptions()
            End If

            Return dadosResultado

        Catch ex As Exception
            Throw New ObterClientesVencidosExceptions(ex.Message)

        Finally
            _ObterRelacaoCX_Cartao = Nothing
        End Try

    End Function

End Class
