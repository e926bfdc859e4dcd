' Passes SeqRemessa, LocalArquivo and CBco unchanged to AdcionarSequenciaRemessaDao. Any result
' other than True, and any error, leaves as AdcionarSequenciaRemessaExceptions.
Imports Financeiro.DAL
Imports Key.Entidades
Public Class AdcionarSequenciaRemessaBo

    Private _nova As AdcionarSequenciaRemessaDao
    Public Function AdcionarSequenciaRemessa(ByVal SeqRemessa As Integer, ByVal LocalArquivo As String, ByVal CBco As Integer) As Boolean

        Try
            _nova = New AdcionarSequenciaRemessaDao
            Dim r As Boolean = _nova.AdcionarSequenciaRemessa(SeqRemessa, LocalArquivo, CBco)
            ' The exception thrown for False is caught at once by the Catch below and rethrown
            ' with its default message, so this method returns True or throws, never False.
            If r = False Then
                Throw New AdcionarSequenciaRemessaExceptions
            End If
            Return r
        Catch ex As Exception
            Throw New AdcionarSequenciaRemessaExceptions(ex.Message)
        Finally
            _nova = Nothing
        End Try

    End Function


End Class
