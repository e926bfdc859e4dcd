Imports MySql.Data.MySqlClient

''' <summary>
''' The client status check: reads the company's row in the vendor's client registry
''' (table empresa_cliente of the vendor's MySQL server: the address the installer gave Sinc, the
''' database and login of the settings MysqlBanco, MysqlUsuario and MysqlSenha). True only when
''' the company is there and active; a server that cannot be reached raises its error.
''' </summary>
Public Class VerificacaoClienteService

    ''' <summary>The company being installed; its CNPJ is used when no document is given.</summary>
    Public Shared Property DadosEmpresaLogada As Key.Entidades.Key_Empresa

    Public Shared Async Function VerificarStatusCliente(documento As String, versao As String) As Task(Of Boolean)
        If documento = "" AndAlso DadosEmpresaLogada IsNot Nothing Then documento = DadosEmpresaLogada.CGC
        Using con As New MySqlConnection("server=" & TellaRia.Sinc.ipservidorMYSQL & ";Port=" & TellaRia.Sinc.portansql & ";Database=" & My.Settings.MysqlBanco &
                                         ";Uid=" & My.Settings.MysqlUsuario & ";Pwd=" & My.Settings.MysqlSenha & ";connection timeout=10")
            Await con.OpenAsync()
            Using cmd As New MySqlCommand("SELECT ativa FROM empresa_cliente WHERE cnpj_cpf_cliente = @doc", con)
                cmd.Parameters.AddWithValue("@doc", documento)
                Dim ativa = Await cmd.ExecuteScalarAsync()
                Return ativa IsNot Nothing AndAlso Convert.ToBoolean(ativa)
            End Using
        End Using
    End Function

End Class
