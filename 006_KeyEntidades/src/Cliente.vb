''' <summary>
''' Holds a flat set of auto-implemented read-write properties added on top of Pessoa, with no
''' methods or validation of its own. Values are only stored and returned, and nothing in the class
''' ties one property to another, so any consistency between them is up to the code that fills and
''' reads the object. Initializers run when an instance is constructed, so every property starts
''' from a defined value.
''' </summary>
Public Class Cliente
    Inherits Pessoa
    ''' <summary>
    ''' Each String property is initialized to an empty string, so reading one that was never set
    ''' gives "" rather than Nothing.
    ''' </summary>
    Property Cpf() As String = ""
    Property Cgc() As String = ""
    Property IE() As String = ""
    Property RG() As String = ""
    ''' <summary>
    ''' DateTime properties have no initializer, so an unset date reads as DateTime.MinValue and
    ''' cannot be told apart from that value being assigned.
    ''' </summary>
    Property DRG() As DateTime
    Property Natu() As String = ""
    Property DNasc() As DateTime
    Property Civil() As String = ""
    Property Dep() As String = ""
    Property TRes() As String = ""
    Property Casa() As String = ""
    ''' <summary>
    ''' Double and Integer properties start at 0 when not assigned, so a zero may mean either unset
    ''' or set to zero.
    ''' </summary>
    Property Aluguel() As Double
    Property NConj() As String = ""
    Property CpfConj() As String = ""
    Property Pai() As String = ""
    Property Mae() As String = ""
    Property EndPais() As String = ""
    Property FonePais() As String = ""
    Property CidPais() As String = ""
    Property Trab() As String = ""
    Property EndTrab() As String = ""
    Property CidTrab() As String = ""
    Property FoneTrab() As String = ""
    Property Cargo() As String = ""
    Property TServ() As String = ""
    Property SalNor() As Double
    Property SalReg() As Double
    Property TSalario() As String = ""
    Property Limite() As Double
    Property Dia() As Integer
    Property ADesc() As Double
    Property NAval() As String = ""
    Property EndAval() As String = ""
    Property BairAval() As String = ""
    Property CidAval() As String = ""
    Property UFAval() As String = ""
    Property CepAval() As String = ""
    Property FoneAval() As String = ""
    Property CeluAval() As String = ""
    Property CPFAval() As String = ""
    Property RGAval() As String = ""
    Property DNascAval() As DateTime
    Property NAut1() As String = ""
    Property NAut2() As String = ""
    Property NAut3() As String = ""
    Property NAut4() As String = ""
    Property NCom() As String = ""
    Property DNascCom() As DateTime
    Property CeluCom() As String = ""
    Property NCon1() As String = ""
    Property NCon2() As String = ""
    Property DNascCon1() As DateTime
    Property DNascCon2() As DateTime
    Property Ramo() As String = ""
    Property DUVen() As DateTime
    Property VUVen() As Double
    Property EndCob() As String = ""
    Property BairCob() As String = ""
    Property CidCob() As String = ""
    Property UFCob() As String = ""
    Property CepCob() As String = ""
    Property PostalCob() As String = ""
    Property FoneCob() As String = ""
    Property FaxCob() As String = ""
    ''' <summary>
    ''' Starts as False until assigned.
    ''' </summary>
    Property TemLocal() As Boolean
    Property DUBloq() As DateTime
    Property Placa() As String = ""
    Property CidPlaca() As String = ""
    Property UFPlaca() As String = ""
    Property CTrans() As Integer
    Property TDoc() As String = ""
    Property CVend() As Integer
    Property Parc() As String = ""
    Property TolDesc() As Double
    Property TolJuro() As Double
    Property AJuro() As Double
    Property dia2() As Integer
    Property CCOIPadrao() As Integer
    Property Suframa() As String = ""
    Property tTributo() As Integer
    Property AliqTributo() As Double
    Property FatuAcimaDE() As Double
    ''' <summary>
    ''' The only property with a non-empty default, "B", set at construction and replaced by any
    ''' later assignment or object initializer.
    ''' </summary>
    Property Conc() As String = "B"

End Class
