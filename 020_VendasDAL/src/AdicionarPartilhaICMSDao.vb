''' <summary>
''' Stores in PARTILHA_ICMS whether the ICMS of a sale from one state to another, to a buyer of
''' the given kind of person, is shared between the two states.
''' </summary>
Public Class AdicionarPartilhaICMSDao

    Public Function AdicionarPartilhaICMS(ufOrigem As String, ufDestino As String, tipo_pessoa As String, aplicar As Boolean) As Boolean
        Return Inserir("PARTILHA_ICMS", New With {.UFOrigem = ufOrigem, .UFDestino = ufDestino, .Tipo_Pessoa = tipo_pessoa, .Aplicar = aplicar})
    End Function
End Class
