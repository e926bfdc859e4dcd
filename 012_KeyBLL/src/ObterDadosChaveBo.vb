''' <summary>Reads the registration records stored on this machine.</summary>
Public Class ObterDadosChaveBo
    Public Function ObterDadosChave() As DataTable
        Return New IncluiChaveRegistroDao().ObterDadosChave()
    End Function
End Class
