''' <summary>
''' Adds a client, supplier or employee (Tipo "CLI", "FUN", …) to CLIFOR with its code and a short
''' set of data. Returns True or throws AdicionarClienteResumidoExceptions.
''' </summary>
Public Class AdicionarClienteResumidoBo
    Public Function AdicionarClienteResumido(ByVal CCliFor As Integer, ByVal NCliFor As String, ByVal IE As String,
                                             ByVal Juridica As Boolean, ByVal CGC As String, ByVal Cep As String,
                                             ByVal Cid As String, ByVal Bair As String, ByVal UF As String,
                                             ByVal CCid As String, ByVal [End] As String, ByVal Email As String,
                                             ByVal Fant As String, ByVal Tipo As String, ByVal Venda As Boolean) As Boolean
        Try
            Return New Cadastro.DAL.AdicionarClienteResumidoDao().AdicionarClienteResumido(CCliFor, NCliFor, IE, Juridica, CGC, Cep,
                                                                                         Cid, Bair, UF, CCid, [End], Email, Fant, Tipo, Venda)
        Catch ex As Exception
            Throw New AdicionarClienteResumidoExceptions(ex.Message)
        End Try
    End Function
End Class
