Imports System.IO
Imports System.Reflection

Public Class InformacaoAssembly
    Private ReadOnly assembly As Assembly
    Sub New(assembly As Assembly)
        If assembly Is Nothing Then Throw New ArgumentNullException("assembly")
        Me.assembly = assembly
    End Sub

    Public ReadOnly Property ProductTitle As String
        Get
            ' Without a title attribute, the file name of the code base is used instead; a code
            ' base ending in "App.exe" gives "App".
            Return Me.GetAttributeValue(Of AssemblyTitleAttribute)(
                Function(a) a.Title, Path.GetFileNameWithoutExtension(assembly.CodeBase))
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Dim OutputVersion As String = String.Empty
            Dim VersionString As Version = assembly.GetName().Version
            If VersionString IsNot Nothing Then
                Return VersionString.ToString()
            End If

            ' Used only when the assembly name carries no version.
            Return "1.0.0.0"
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            ' No default is given, so this returns Nothing when the attribute is absent; the same
            ' holds for the next three properties.
            Return Me.GetAttributeValue(Of AssemblyDescriptionAttribute)(Function(a) a.Description)
        End Get
    End Property

    Public ReadOnly Property Product As String
        Get
            Return Me.GetAttributeValue(Of AssemblyProductAttribute)(Function(a) a.Product)
        End Get
    End Property

    Public ReadOnly Property Copyright As String
        Get
            Return Me.GetAttributeValue(Of AssemblyCopyrightAttribute)(Function(a) a.Copyright)
        End Get
    End Property

    Public ReadOnly Property Company As String
        Get
            Return Me.GetAttributeValue(Of AssemblyCompanyAttribute)(Function(a) a.Company)
        End Get
    End Property


    Protected Function GetAttributeValue(Of TAttr As Attribute)(ByVal resolveFunc As Func(Of TAttr, String),
                          Optional ByVal defaultResult As String = Nothing) As String

        Dim attributes = assembly.GetCustomAttributes(GetType(TAttr), False)
        If attributes.Length > 0 Then
            ' If several attributes match, only the first one is read.
            Return resolveFunc(DirectCast(attributes(0), TAttr))
        End If

        Return defaultResult
    End Function
End Class
