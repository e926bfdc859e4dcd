''' <summary>
''' Holds three plain data classes with no behaviour of their own: each private backing field is
''' exposed by a read/write property that stores and returns the value unchanged, with no
''' validation, conversion or change notification. CX_COFRE mixes nullable fields, whose unset state
''' is Nothing, with string and numeric fields that start as "" or 0. CX_CONTA gives every field an
''' initializer of "", 0 or False, so a fresh instance holds no Nothing until a caller assigns one.
''' CX_CUSTO has no initializers, so its strings start as Nothing while its number starts at 0 and
''' its Booleans at False. None of the classes refers to another; any link between them lives in the
''' code that fills them.
''' </summary>
Public Class CX_COFRE

    ''' <summary>
    ''' ID has no initializer, so a new instance reports ID.HasValue = False, and reading ID.Value
    ''' before any assignment throws InvalidOperationException.
    ''' </summary>
    Private _ID As Int32?
    Public Property ID() As Int32?
        Get
            Return _ID
        End Get
        Set(ByVal value As Int32?)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' Being nullable, DMov can say "no date set" with Nothing instead of the DateTime.MinValue a
    ''' plain DateTime field would hold by default.
    ''' </summary>
    Private _DMov As DateTime?
    Public Property DMov() As DateTime?
        Get
            Return _DMov
        End Get
        Set(ByVal value As DateTime?)
            _DMov = value
        End Set
    End Property

    ''' <summary>
    ''' Starting at "" lets callers use string members on a new object without a null check, but the
    ''' setter accepts Nothing and stores it as given, which removes that guarantee.
    ''' </summary>
    Private _Origem2 As String = ""
    Public Property Origem2() As String
        Get
            Return _Origem2
        End Get
        Set(ByVal value As String)
            _Origem2 = value
        End Set
    End Property

    Private _Origem1 As String = ""
    Public Property Origem1() As String
        Get
            Return _Origem1
        End Get
        Set(ByVal value As String)
            _Origem1 = value
        End Set
    End Property

    ''' <summary>
    ''' As a plain Int32, CCLifor is 0 both when never set and when set to 0; the two cases cannot
    ''' be told apart.
    ''' </summary>
    Private _CCLifor As Int32 = 0
    Public Property CCLifor() As Int32
        Get
            Return _CCLifor
        End Get
        Set(ByVal value As Int32)
            _CCLifor = value
        End Set
    End Property

    Private _NClifor As String = ""
    Public Property NClifor() As String
        Get
            Return _NClifor
        End Get
        Set(ByVal value As String)
            _NClifor = value
        End Set
    End Property

    Private _DC As String = ""
    Public Property DC() As String
        Get
            Return _DC
        End Get
        Set(ByVal value As String)
            _DC = value
        End Set
    End Property

    ''' <summary>
    ''' The explicit = Nothing matches the default for Double?. Visual Basic arithmetic on nullables
    ''' propagates Nothing: if Saldo_ant is Nothing and Valor is 50, Saldo_ant + Valor gives
    ''' Nothing, not 50.
    ''' </summary>
    Private _Saldo_Atu As Double? = Nothing
    Public Property Saldo_Atu() As Double?
        Get
            Return _Saldo_Atu
        End Get
        Set(ByVal value As Double?)
            _Saldo_Atu = value
        End Set
    End Property

    ''' <summary>
    ''' Saldo_ant is independent of Saldo_Atu and Valor; the class never computes one from the
    ''' others, so any balance rule is kept by the caller.
    ''' </summary>
    Private _Saldo_ant As Double? = Nothing
    Public Property Saldo_ant() As Double?
        Get
            Return _Saldo_ant
        End Get
        Set(ByVal value As Double?)
            _Saldo_ant = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the two balances, Valor is not nullable and always holds a number, 0 when unset.
    ''' </summary>
    Private _Valor As Double = 0
    Public Property Valor() As Double
        Get
            Return _Valor
        End Get
        Set(ByVal value As Double)
            _Valor = value
        End Set
    End Property

    ''' <summary>
    ''' fechado has three states: True, False and Nothing. A test such as If obj.fechado Then treats
    ''' Nothing as False, so code that must tell "unset" from "False" has to check HasValue.
    ''' </summary>
    Private _fechado As Boolean? = Nothing
    Public Property fechado() As Boolean?
        Get
            Return _fechado
        End Get
        Set(ByVal value As Boolean?)
            _fechado = value
        End Set
    End Property

    ''' <summary>
    ''' OBS starts as "" and, like the other strings, has no length limit or trimming applied here.
    ''' </summary>
    Private _OBS As String = ""
    Public Property OBS() As String
        Get
            Return _OBS
        End Get
        Set(ByVal value As String)
            _OBS = value
        End Set
    End Property

End Class

''' <summary>
''' Every field of CX_CONTA is independent: setting one flag or amount never changes another, and no
''' combination is rejected.
''' </summary>
Public Class CX_CONTA

    ''' <summary>
    ''' The lowercase id property and its _id field differ only by the underscore, since Visual
    ''' Basic names are case-insensitive.
    ''' </summary>
    Private _id As Int32 = 0
    Public Property id() As Int32
        Get
            Return _id
        End Get
        Set(ByVal value As Int32)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Class1 to Class4 are four separate strings; no order or consistency between them is
    ''' enforced.
    ''' </summary>
    Private _Class1 As String = ""
    Public Property Class1() As String
        Get
            Return _Class1
        End Get
        Set(ByVal value As String)
            _Class1 = value
        End Set
    End Property

    Private _Class2 As String = ""
    Public Property Class2() As String
        Get
            Return _Class2
        End Get
        Set(ByVal value As String)
            _Class2 = value
        End Set
    End Property

    Private _Class3 As String = ""
    Public Property Class3() As String
        Get
            Return _Class3
        End Get
        Set(ByVal value As String)
            _Class3 = value
        End Set
    End Property

    Private _Class4 As String = ""
    Public Property Class4() As String
        Get
            Return _Class4
        End Get
        Set(ByVal value As String)
            _Class4 = value
        End Set
    End Property

    ''' <summary>
    ''' CConta is a String, while CContaX further down is an Int32; the class never converts between
    ''' them or keeps them in step.
    ''' </summary>
    Private _CConta As String = ""
    Public Property CConta() As String
        Get
            Return _CConta
        End Get
        Set(ByVal value As String)
            _CConta = value
        End Set
    End Property

    Private _NConta As String = ""
    Public Property NConta() As String
        Get
            Return _NConta
        End Get
        Set(ByVal value As String)
            _NConta = value
        End Set
    End Property

    Private _Natu As String = ""
    Public Property Natu() As String
        Get
            Return _Natu
        End Get
        Set(ByVal value As String)
            _Natu = value
        End Set
    End Property

    Private _Tipo As String = ""
    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal value As String)
            _Tipo = value
        End Set
    End Property

    ''' <summary>
    ''' From CX through Rd, each flag is a non-nullable Boolean defaulting to False, so a new
    ''' instance has every flag off and there is no "unset" state.
    ''' </summary>
    Private _CX As Boolean = False
    Public Property CX() As Boolean
        Get
            Return _CX
        End Get
        Set(ByVal value As Boolean)
            _CX = value
        End Set
    End Property

    Private _PAP As Boolean = False
    Public Property PAP() As Boolean
        Get
            Return _PAP
        End Get
        Set(ByVal value As Boolean)
            _PAP = value
        End Set
    End Property

    Private _PAV As Boolean = False
    Public Property PAV() As Boolean
        Get
            Return _PAV
        End Get
        Set(ByVal value As Boolean)
            _PAV = value
        End Set
    End Property

    Private _RAP As Boolean = False
    Public Property RAP() As Boolean
        Get
            Return _RAP
        End Get
        Set(ByVal value As Boolean)
            _RAP = value
        End Set
    End Property

    Private _RAV As Boolean = False
    Public Property RAV() As Boolean
        Get
            Return _RAV
        End Get
        Set(ByVal value As Boolean)
            _RAV = value
        End Set
    End Property

    Private _Bco As Boolean = False
    Public Property Bco() As Boolean
        Get
            Return _Bco
        End Get
        Set(ByVal value As Boolean)
            _Bco = value
        End Set
    End Property

    Private _Folha As Boolean = False
    Public Property Folha() As Boolean
        Get
            Return _Folha
        End Get
        Set(ByVal value As Boolean)
            _Folha = value
        End Set
    End Property

    Private _Veic As Boolean = False
    Public Property Veic() As Boolean
        Get
            Return _Veic
        End Get
        Set(ByVal value As Boolean)
            _Veic = value
        End Set
    End Property

    Private _DPDesc As Boolean = False
    Public Property DPDesc() As Boolean
        Get
            Return _DPDesc
        End Get
        Set(ByVal value As Boolean)
            _DPDesc = value
        End Set
    End Property

    Private _CC As Boolean = False
    Public Property CC() As Boolean
        Get
            Return _CC
        End Get
        Set(ByVal value As Boolean)
            _CC = value
        End Set
    End Property

    Private _CXV As Boolean = False
    Public Property CXV() As Boolean
        Get
            Return _CXV
        End Get
        Set(ByVal value As Boolean)
            _CXV = value
        End Set
    End Property

    Private _Rel As Boolean = False
    Public Property Rel() As Boolean
        Get
            Return _Rel
        End Get
        Set(ByVal value As Boolean)
            _Rel = value
        End Set
    End Property

    Private _Rd As Boolean = False
    Public Property Rd() As Boolean
        Get
            Return _Rd
        End Get
        Set(ByVal value As Boolean)
            _Rd = value
        End Set
    End Property

    ''' <summary>
    ''' CFolha defaults to 0, the same value an explicit assignment of 0 would leave.
    ''' </summary>
    Private _CFolha As Int32 = 0
    Public Property CFolha() As Int32
        Get
            Return _CFolha
        End Get
        Set(ByVal value As Int32)
            _CFolha = value
        End Set
    End Property

    Private _Obs As String = ""
    Public Property Obs() As String
        Get
            Return _Obs
        End Get
        Set(ByVal value As String)
            _Obs = value
        End Set
    End Property

    Private _Dica As String = ""
    Public Property Dica() As String
        Get
            Return _Dica
        End Get
        Set(ByVal value As String)
            _Dica = value
        End Set
    End Property

    Private _Titulo1 As String = ""
    Public Property Titulo1() As String
        Get
            Return _Titulo1
        End Get
        Set(ByVal value As String)
            _Titulo1 = value
        End Set
    End Property

    Private _Titulo2 As String = ""
    Public Property Titulo2() As String
        Get
            Return _Titulo2
        End Get
        Set(ByVal value As String)
            _Titulo2 = value
        End Set
    End Property

    Private _Titulo3 As String = ""
    Public Property Titulo3() As String
        Get
            Return _Titulo3
        End Get
        Set(ByVal value As String)
            _Titulo3 = value
        End Set
    End Property

    Private _Titulo4 As String = ""
    Public Property Titulo4() As String
        Get
            Return _Titulo4
        End Get
        Set(ByVal value As String)
            _Titulo4 = value
        End Set
    End Property

    ''' <summary>
    ''' Valor1 to Valor4 and Empres are plain Double values defaulting to 0; they are not summed or
    ''' checked against each other here.
    ''' </summary>
    Private _Valor1 As Double = 0
    Public Property Valor1() As Double
        Get
            Return _Valor1
        End Get
        Set(ByVal value As Double)
            _Valor1 = value
        End Set
    End Property

    Private _Valor2 As Double = 0
    Public Property Valor2() As Double
        Get
            Return _Valor2
        End Get
        Set(ByVal value As Double)
            _Valor2 = value
        End Set
    End Property

    Private _Valor3 As Double = 0
    Public Property Valor3() As Double
        Get
            Return _Valor3
        End Get
        Set(ByVal value As Double)
            _Valor3 = value
        End Set
    End Property

    Private _Empres As Double = 0
    Public Property Empres() As Double
        Get
            Return _Empres
        End Get
        Set(ByVal value As Double)
            _Empres = value
        End Set
    End Property

    Private _Valor4 As Double = 0
    Public Property Valor4() As Double
        Get
            Return _Valor4
        End Get
        Set(ByVal value As Double)
            _Valor4 = value
        End Set
    End Property

    ''' <summary>
    ''' CX_CUSTO also has Desab and CC Booleans with the same names, but they are separate fields on
    ''' a separate class; copying values between the two is up to the caller.
    ''' </summary>
    Private _Desab As Boolean = False
    Public Property Desab() As Boolean
        Get
            Return _Desab
        End Get
        Set(ByVal value As Boolean)
            _Desab = value
        End Set
    End Property

    ''' <summary>
    ''' CContaX stays 0 until assigned and is not derived from CConta.
    ''' </summary>
    Private _CContaX As Int32 = 0
    Public Property CContaX() As Int32
        Get
            Return _CContaX
        End Get
        Set(ByVal value As Int32)
            _CContaX = value
        End Set
    End Property

End Class

''' <summary>
''' CX_CUSTO declares its fields without initializers, so it relies on the language defaults, unlike
''' the other two classes.
''' </summary>
Public Class CX_CUSTO

    ''' <summary>
    ''' CCusto starts at 0 by default.
    ''' </summary>
    Private _CCusto As Int32
    Public Property CCusto As Int32
        Get
            Return _CCusto
        End Get
        Set(ByVal value As Int32)
            _CCusto = value
        End Set
    End Property

    ''' <summary>
    ''' NCusto starts as Nothing: Len(NCusto) returns 0, but NCusto.Length throws
    ''' NullReferenceException until a string is assigned.
    ''' </summary>
    Private _NCusto As String
    Public Property NCusto As String
        Get
            Return _NCusto
        End Get
        Set(ByVal value As String)
            _NCusto = value
        End Set
    End Property

    ''' <summary>
    ''' Status also starts as Nothing, so comparing it with = "" is True in Visual Basic, while
    ''' String.Equals(Status, "") is False.
    ''' </summary>
    Private _Status As String
    Public Property Status As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property

    ''' <summary>
    ''' Desab and CC default to False and are never read or changed by the class itself.
    ''' </summary>
    Private _Desab As Boolean
    Public Property Desab As Boolean
        Get
            Return _Desab
        End Get
        Set(ByVal value As Boolean)
            _Desab = value
        End Set
    End Property

    Private _CC As Boolean
    Public Property CC As Boolean
        Get
            Return _CC
        End Get
        Set(ByVal value As Boolean)
            _CC = value
        End Set
    End Property

End Class
