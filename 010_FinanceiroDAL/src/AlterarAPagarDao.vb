Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao

''' <summary>
''' Updates APAGAR from the filled fields of _Apagar, as AlterarAReceberDao does for ARECEBER:
''' blank text, numbers of zero or less and unset dates are left as they are, Desab is always
''' written. The row is chosen by ID when positive, otherwise by Doc and CCliFor, otherwise by Doc
''' alone. True once committed; a failure rolls back and throws.
''' </summary>
Public Class AlterarAPagarDao
    Public _Apagar As Apagar

    Public Function AlterarAPagar() As Boolean
        Return Executar(Function(Command)
                            ' "?" binds by position: the SET columns in this order, then the WHERE values.
                            Dim campos As New List(Of String)
                            Dim grava = Sub(nome As String, valor As Object)
                                            campos.Add(nome & "=?")
                                            Command.Parameters.AddWithValue("?", valor)
                                        End Sub
                            Dim texto = Sub(nome As String, valor As String, tamanho As Integer)
                                            If valor.Trim <> "" Then grava(nome, ExtencaoSolar.Left(valor.Trim, tamanho))
                                        End Sub
                            Dim numero = Sub(nome As String, valor As Double)
                                             If valor > 0 Then grava(nome, valor)
                                         End Sub
                            Dim data = Sub(nome As String, valor As Date?)
                                           If valor.HasValue Then grava(nome, valor.Value)
                                       End Sub
                            With _Apagar
                                texto("Origem1", .Origem1, 100)
                                texto("Origem2", .Origem2, 100)
                                numero("JuroM", .JuroM)
                                numero("CCliFor", .CCliFor)
                                texto("NCliFor", .NCliFor, 50)
                                numero("Forma", .Forma)
                                numero("COutro", .COutro)
                                numero("CConta", .CConta)
                                numero("CMoeda", .CMoeda)
                                texto("Bco", .Bco, 10)
                                texto("TDoc", .TDoc, 10)
                                texto("Doc", .Doc, 100)
                                data("DMov", .DMov)
                                data("DEmis", .DEmis)
                                data("DVenc", .DVenc)
                                data("DDesc", .DDesc)
                                numero("Valor", .Valor)
                                numero("Saldo", .Saldo)
                                If .Obs1.Trim <> "" Then grava("Obs1", .Obs1.Trim)
                                numero("CVend", .CVend)
                                numero("CCusto", .CCusto)
                                numero("[Desc]", .Desc)
                                numero("iDesc", .iDesc)
                                numero("Juro", .Juro)
                                numero("Multa", .Multa)
                                grava("Desab", .Desab)
                                Dim onde As String = "DOC=?"
                                If .ID > 0 Then
                                    onde = "ID=?"
                                    Command.Parameters.AddWithValue("?", .ID)
                                Else
                                    Command.Parameters.AddWithValue("?", .Doc)
                                    If .CCliFor > 0 Then
                                        onde &= " and APAGAR.CCLifor = ?"
                                        Command.Parameters.AddWithValue("?", .CCliFor)
                                    End If
                                End If
                                Return "UPDATE APAGAR SET " & String.Join(",", campos) & " Where " & onde
                            End With
                        End Function)
    End Function

End Class
