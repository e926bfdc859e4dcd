' Returns the highest boleto sequence (seqLocal) stored in Bco for one bank or, when IDBanco is
' set, the highest bank code, with the shared connection opened and closed around the query.
Imports System.Data.OleDb

Imports Loguin.DAL.Conexao

Public Class ObtemUltimoBoletoBancoSelecionadoDao
    ''' <summary>
    ''' Declared without a type, so Command and its members are bound at run time.
    ''' </summary>
    Dim Command = New OleDbCommand()
    Dim Dt As DataTable

    ''' <summary>
    ''' The result is the current maximum, not the next number; a missing or zero maximum is
    ''' reported as 1.
    ''' </summary>
    Function ObtemUltimoBoletoBancoSelecionado(Optional CBco As Integer = 0, Optional IDBanco As Boolean = False) As Integer

        Try
            Dim NumBoleto As Integer = 0

            Command = New OleDbCommand
            Conectar()
            Command.Connection = connection
            Dim Sql As String = ""
            If Not IDBanco Then
                Sql = "SELECT Max(seqLocal) AS MaxUltimoBoleto FROM Bco where CBco=" & Val(CBco)
            Else
                Sql = "SELECT Max(CBCo) AS MaxUltimoBoleto FROM Bco "
            End If

            Command.CommandText = Sql
            Dim dr = Command.ExecuteReader

            While dr.Read
                Try
                    ' An aggregate without GROUP BY yields one row, so this runs once. A null
                    ' maximum gives empty text, which fails to convert to Integer and is caught as
                    ' 1.
                    NumBoleto = dr("MaxUltimoBoleto").ToString

                    If NumBoleto = 0 Then
                        NumBoleto = 1
                    End If
                Catch ex As Exception
                    NumBoleto = 1
                End Try

            End While
            dr.Close()
            Command.Dispose()

            Return NumBoleto
        Catch ex As Exception

            Throw New Exception(ex.Message)

        Finally
            If Command IsNot Nothing Then


                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Desconectar()

        End Try
    End Function

End Class
