' Stand-in for the Unimake library's network check (Unimake.Net.Utility), which is not served.
Imports System.Configuration
Imports System.Net.Sockets

Namespace Net

    Public Class Utility

        ''' <summary>
        ''' True when a TCP connection to the host of the app setting "Unimake.InternetHost"
        ''' ("host:port", default 127.0.0.1:80) opens within segundos seconds.
        ''' </summary>
        Public Shared Function HasInternetConnection(segundos As Integer) As Boolean
            Dim endereco = If(ConfigurationManager.AppSettings("Unimake.InternetHost"), "127.0.0.1:80").Split(":"c)
            Try
                Using cliente As New TcpClient
                    Return cliente.ConnectAsync(endereco(0), CInt(endereco(1))).Wait(segundos * 1000) AndAlso cliente.Connected
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
