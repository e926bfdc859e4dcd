Namespace Consulta.CNPJ.Models

    ''' <summary>
    ''' The company data that the CNPJ web service answers as JSON (its keys are these names in
    ''' lower case). Cnpj stays Nothing until an answer fills it.
    ''' </summary>
    Public Class CNPJResult
        Public Property Cnpj As String
        Public Property Nome As String
        Public Property Fantasia As String
        Public Property Logradouro As String
        Public Property Bairro As String
        Public Property Cep As String
        Public Property Municipio As String
        Public Property Uf As String
        Public Property Telefone As String
    End Class

End Namespace
