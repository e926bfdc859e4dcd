''' <summary>
''' Extends CCLifor with a flat record of auto-implemented properties, grouped as identity, address
''' and phones, four RC slots, three RB slots and other details. The constructor sets every string
''' property declared here to an empty string, IdClifor and TolJuro to zero and sinc to True, so
''' reading those members on a new object gives a value rather than Nothing. Members the constructor
''' does not touch keep their type defaults.
''' </summary>
Public Class Pessoa : Inherits CCLifor
    Public Sub New()

        'Objeto
        Me.IdClifor = 0
        ' Because the strings start as empty strings, concatenation, Length and comparisons work
        ' on a fresh object without a Nothing check; IdClifor starts at 0.
        Me.Tipo = ""
        Me.Pessoa = ""
        Me.NCliFor = ""
        Me.Fant = ""

        'Endereco
        Me.End = ""
        Me.Bair = ""
        Me.Cid = ""
        Me.UF = ""
        Me.Cep = ""
        Me.Postal = ""
        Me.Fone1 = ""
        Me.Fone2 = ""
        Me.Fone3 = ""
        Me.Celu = ""
        Me.Fax = ""

        'RC
        Me.RC1 = ""
        Me.RC2 = ""
        Me.RC3 = ""
        Me.RC4 = ""
        Me.FoneRC1 = ""
        Me.FoneRC2 = ""
        Me.FoneRC3 = ""
        Me.FoneRC4 = ""
        Me.NConRC1 = ""
        Me.NConRC2 = ""
        Me.NConRC3 = ""
        Me.NConRC4 = ""

        'RB
        Me.RB1 = ""
        Me.RB2 = ""
        Me.RB3 = ""
        Me.AgRB1 = ""
        Me.AgRB2 = ""
        Me.AgRB3 = ""
        Me.CCRB1 = ""
        Me.CCRB2 = ""
        Me.CCRB3 = ""
        Me.FoneRB1 = ""
        Me.FoneRB2 = ""
        Me.FoneRB3 = ""
        Me.CidRB1 = ""
        Me.CidRB2 = ""
        Me.CidRB3 = ""

        'Outros
        Me.Resp = ""
        Me.Email = ""
        Me.Home = ""
        Me.Obs = ""
        Me.Foto = ""
        Me.NCID = ""
        Me.CPais = ""
        Me.NPais = ""
        ' sinc is the only Boolean the constructor sets, and it starts True; the other flags stay
        ' False.
        Me.sinc = True
        Me.TolJuro = 0

    End Sub

    Public Property IdClifor As Integer
    Public Property Tipo As String
    Public Property Pessoa As String
    Public Property NCliFor As String
    Public Property Fant As String
    ''' <summary>
    ''' Brackets let the keyword End serve as a property name; inside the class it is reached as
    ''' Me.End without them.
    ''' </summary>
    Public Property [End] As String
    Public Property Bair As String
    Public Property Cid As String
    Public Property UF As String
    Public Property Cep As String
    Public Property Postal As String
    Public Property Fone1 As String
    Public Property Fone2 As String
    Public Property Fone3 As String
    Public Property Celu As String
    Public Property Fax As String

    'RC
    Public Property RC1 As String
    Public Property RC2 As String
    Public Property RC3 As String
    Public Property RC4 As String
    Public Property FoneRC1 As String
    Public Property FoneRC2 As String
    Public Property FoneRC3 As String
    Public Property FoneRC4 As String
    Public Property NConRC1 As String
    Public Property NConRC2 As String
    Public Property NConRC3 As String
    Public Property NConRC4 As String

    'RB
    Public Property RB1 As String
    Public Property RB2 As String
    Public Property RB3 As String
    Public Property AgRB1 As String
    Public Property AgRB2 As String
    Public Property AgRB3 As String
    Public Property CCRB1 As String
    Public Property CCRB2 As String
    Public Property CCRB3 As String
    Public Property FoneRB1 As String
    Public Property FoneRB2 As String
    Public Property FoneRB3 As String
    Public Property CidRB1 As String
    Public Property CidRB2 As String
    Public Property CidRB3 As String

    'Outras Informacoes
    Public Property DCad As DateTime
    Public Property Resp As String
    Public Property Email As String
    Public Property Home As String
    Public Property Obs As String
    Public Property Lock As Boolean
    Public Property NHabil As Boolean
    Public Property Lock1 As Boolean
    Public Property NHabil1 As Boolean
    ''' <summary>
    ''' CCusto is not set by the constructor and starts at 0.
    ''' </summary>
    Public Property CCusto As Integer
    Public Property Foto As String
    Public Property Desab As Boolean
    Public Property NCID As String
    Public Property CPais As String
    Public Property NPais As String
    Public Property sinc As Boolean
    Public Property TolJuro As Double
End Class
