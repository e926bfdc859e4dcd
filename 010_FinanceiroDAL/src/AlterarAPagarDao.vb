Imports Key.Entidades
Imports Loguin.DAL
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
        ' "?" binds by position: the SET columns in this order, then the WHERE values.
        Dim campos As New List(Of String)
        Dim valores As New List(Of Object)
        Dim grava = Sub(nome As String, valor As Object)
                        campos.Add(nome & "=?")
                        valores.Add(valor)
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
        Try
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
                Dim onde As String = " Where ID=?"
                If .ID > 0 Then
                    valores.Add(.ID)
                ElseIf .CCliFor > 0 Then
                    onde = " Where DOC=? and APAGAR.CCLifor = ?"
                    valores.AddRange({ .Doc, .CCliFor})
                Else
                    onde = " Where DOC=?"
                    valores.Add(.Doc)
                End If
                Executar("UPDATE APAGAR SET " & String.Join(",", campos) & onde, valores.ToArray())
            End With
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
