''' <summary>
''' Lists the open service orders of TMP_DOS, newest first.
''' </summary>
Public Class ObterRelacaoTMP_DOSDao

    ''' <summary>
    ''' Where sParametro is sought.
    ''' </summary>
    Public Enum TipoParametro
        Documento
        NomeCliente
        Valor
        Obs
        NVeic
    End Enum

    ''' <summary>
    ''' Blank, zero or Nothing filters add no condition. Doc and STATUS must match whole; text
    ''' sought through oQue is matched anywhere when likes, otherwise whole, and a Valor is a
    ''' number.
    ''' </summary>
    Public Function ObterRelacaoTMP_DOS(Doc As String, dInicio As Date?, dTFim As Date?, CCliFor As Integer?, oQue As TipoParametro, sParametro As String, STATUS As String, likes As Boolean) As DataTable
        Dim f As New Filtro
        f.Texto("Doc", Doc, False)
        f.Periodo("DEmis", dInicio, dTFim)
        If CCliFor.HasValue Then f.Add("CCliFor = ?", CCliFor.Value)
        If oQue = TipoParametro.Valor Then
            If Val(sParametro) > 0 Then f.Add("VDoc = ?", Val(sParametro))
        Else
            f.Texto({"Doc", "NCliFor", "", "Obs", "Placa"}(oQue), sParametro, likes)
        End If
        f.Texto("STATUS", STATUS, False)
        Return f.Consultar("SELECT * FROM TMP_DOS", " ORDER BY DEmis DESC")
    End Function
End Class
