Imports Key.Entidades

''' <summary>
''' Stores one instalment of a document in PARCELA. Set _Parcela before calling.
''' </summary>
Public Class AdicionarParcelasDao
    Public _Parcela As PARCELA

    Public Function AdicionarParcelas() As Boolean
        Return Inserir("PARCELA", _Parcela)
    End Function
End Class
