''' <summary>
''' The next card movement ID: the highest CX_CARTAO.ID plus one, 1 on an empty table.
''' </summary>
Public Class ObterUltimoCX_CARTAoDao
    Public Function ObterUltimoCX_CArtao() As Integer
        Return ProximoCodigo("CX_CARTAO", "ID")
    End Function
End Class

''' <summary>
''' The next receivable ID: the highest ARECEBER.ID plus one, 1 on an empty table.
''' </summary>
Public Class ObterUltimoIDContasAReceberDao
    Public Function ObterUltimoIDContasAReceber() As Integer
        Return ProximoCodigo("ARECEBER", "ID")
    End Function
End Class
