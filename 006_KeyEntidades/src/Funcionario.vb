''' <summary>
''' A data-only subclass of Pessoa with string, date, Double, Boolean and Integer properties. It
''' adds no validation or behaviour, so every value is set and read by calling code.
''' </summary>
Public Class Funcionario
    Inherits Pessoa

    Public Sub New()
        ' Pessoa's constructor runs first, and then the auto-property initialisers below assign
        ' their defaults.
        MyBase.New()
    End Sub
    ''' <summary>
    ''' String properties default to an empty string rather than Nothing, so callers can read them
    ''' without null checks.
    ''' </summary>
    Public Property Cpf() As String = ""
    Public Property RG() As String = ""
    Public Property DRG As Date
    Public Property Natu() As String = ""
    ''' <summary>
    ''' DNasc, DRG, DEnt, DSai, DFer and DUfer are non-nullable and start at Date.MinValue when
    ''' unset.
    ''' </summary>
    Public Property DNasc() As Date
    Public Property Civil() As String = ""
    Public Property Dep() As String = ""
    Public Property TRes() As String = ""
    Public Property Casa() As String = ""
    Public Property Pai() As String = ""
    Public Property Mae() As String = ""
    Public Property EndPais() As String = ""
    Public Property FonePais() As String = ""
    Public Property CidPais() As String = ""
    Public Property Cargo() As String = ""
    Public Property CTrab() As String = ""
    Public Property SalNor() As Double
    Public Property SalReg() As Double
    Public Property Venda As Boolean
    Public Property DEnt() As Date
    Public Property DSai() As Date
    Public Property DFer() As Date
    Public Property DUfer() As Date
    Public Property SAfast() As String = ""
    Public Property MFunc() As String = ""
    Public Property TSal() As String = ""
    Public Property PIS() As String = ""
    Public Property TComis() As String = ""
    Public Property AComisAP() As Double
    Public Property AComisAV() As Double
    Public Property ADescAP() As Double
    Public Property ADescAV() As Double
    Public Property AComisG() As Double
    Public Property Sexo() As String = ""
    ''' <summary>
    ''' The explicit 0 here matches the Integer default that CCOIPadrao-style properties get
    ''' implicitly.
    ''' </summary>
    Public Property CGru() As Integer = 0
    Public Property CList() As Integer = 0

End Class
