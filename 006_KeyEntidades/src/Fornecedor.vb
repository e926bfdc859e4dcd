''' <summary>
''' A data-only subclass of Pessoa that adds string, date, Double and Integer properties and has no
''' logic of its own, so calling code sets and reads every value.
''' </summary>
Public Class Fornecedor
    Inherits Pessoa

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Each String property starts as an empty string, so a new instance never returns Nothing for
    ''' these unless a caller assigns it.
    ''' </summary>
    Public Property Cpf() As String = ""
    Public Property Cgc() As String = ""
    Public Property IE() As String = ""
    Public Property RG() As String = ""
    ''' <summary>
    ''' Date properties without an initialiser start at Date.MinValue, so an unset date cannot be
    ''' told apart from that value.
    ''' </summary>
    Public Property DRG As Date
    Public Property Natu() As String = ""
    Public Property DNasc() As Date
    Public Property Aluguel() As Double
    Public Property Casa() As String = ""
    Public Property TRes() As String = ""
    Public Property DUCom() As Date
    Public Property VUCom() As Double
    Public Property Marca() As String = ""
    Public Property FoneRepr() As String = ""
    Public Property NRepr() As String = ""
    Public Property Ramo() As String = ""
    Public Property TDoc() As String = ""
    Public Property Parc() As String = ""
    Public Property CCOIPadrao() As Integer
    Public Property tTributo() As Integer

End Class
