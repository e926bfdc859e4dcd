' Adds a solicitation under the next control number. It takes the last value from
' ObterUltimoSolicitDao, adds one, pads it with ZeroFill to width 6 and prefixes "CO", then sends
' it to AdicionarSolicitDao. False or any error raises AdicionarSolicitExceptions.
Imports Vendas.DAL
Imports Extencoes_Solar.Solar.Extencao

Public Class AdicionarSolicitBo

    Private _novaSolicit As AdicionarSolicitDao

    Private _ultimoSolicit As ObterUltimoSolicitDao
    Public _UltimoControle As String


    Public Function AdicionarSolicit(ByVal Cusuario As Integer, NUsuario As String, Senha As String, TipoRecado As String, Recado As String, Obs As String, Doc As String, status As Boolean, NMaq As String) As Boolean
        Try
            _ultimoSolicit = New ObterUltimoSolicitDao
            _UltimoControle = _ultimoSolicit.ObterUltimoSolicit
            ' Under late conversion the string and the integer are added as numbers, so "41" gives
            ' 42, which is stored back as "42". A non-numeric value throws at this point.
            Dim QuantidadeProximo__ As String = _UltimoControle + 1
            _UltimoControle = QuantidadeProximo__
            _novaSolicit = New AdicionarSolicitDao
            Dim AddSolicit As Boolean = _novaSolicit.AdicionarSolicit("CO" & ZeroFill(QuantidadeProximo__.ToString, 6), Cusuario, NUsuario, Senha, TipoRecado, Recado, Obs, Doc, status, NMaq)
            If AddSolicit = False Then
                Throw New AdicionarSolicitExceptions()
            Else
                Return AddSolicit
            End If
        Catch ex As Exception
            Throw New AdicionarSolicitExceptions(ex.Message)
        Finally
            _novaSolicit = Nothing
        End Try
    End Function
End Class
