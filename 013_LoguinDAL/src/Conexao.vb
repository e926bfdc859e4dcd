Imports System.Data.OleDb
Imports StringDeConecao

''' <summary>
''' The one connection to the local database that every data-access class shares.
''' </summary>
Public Module Conexao
    Public connection As OleDbConnection

    ''' <summary>
    ''' Opens the connection with the string last set through LinhaDeConexao; an open one is
    ''' left as it is, since nested calls connect again while it is in use.
    ''' </summary>
    Public Sub Conectar()
        If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then Return
        If connection Is Nothing Then connection = New OleDbConnection()
        connection.ConnectionString = LinhaDeConexao.Linha
        connection.Open()
    End Sub

    Public Sub Desconectar()
        If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then connection.Close()
    End Sub
End Module
