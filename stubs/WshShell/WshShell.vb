' Stand-in for Windows Script Host's shell (IWshRuntimeLibrary through COM), which Mono does not
' have: a shortcut object whose Save writes a real Windows shortcut (.lnk, MS-SHLLINK format).
Imports System.IO
Imports System.Text

<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell
    ''' <summary>A shortcut to be saved at caminho; nothing is written before Save.</summary>
    Public Function CreateShortcut(caminho As String) As Object
        Return New IWshShortcut With {.FullName = caminho}
    End Function
End Class

Public Class IWshShortcut
    Public Property FullName As String
    Public Property Description As String = ""
    Public Property IconLocation As String = ""
    Public Property TargetPath As String = ""

    ''' <summary>
    ''' Writes the shortcut: the header, the target as the local base path of the link's LinkInfo,
    ''' then the description (NAME_STRING) and icon (ICON_LOCATION) strings. Replaces a file already there.
    ''' </summary>
    Public Sub Save()
        Dim alvo = Encoding.Default.GetBytes(TargetPath & vbNullChar)
        Using w As New BinaryWriter(File.Create(FullName), Encoding.Unicode)
            w.Write(&H4C)
            w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
            w.Write(&H2 Or &H4 Or &H40 Or &H80)          ' HasLinkInfo, HasName, HasIconLocation, IsUnicode
            w.Write(&H20)                                ' FILE_ATTRIBUTE_ARCHIVE
            w.Write(New Byte(31) {})                     ' three FILETIMEs, file size, icon index
            w.Write(1) : w.Write(New Byte(11) {})        ' SW_SHOWNORMAL, hot key, reserved
            ' LinkInfo: size, header size, flags (VolumeID and local base path), offsets of its parts
            w.Write(&H1C + &H11 + alvo.Length + 1) : w.Write(&H1C) : w.Write(1)
            w.Write(&H1C) : w.Write(&H1C + &H11) : w.Write(0) : w.Write(&H1C + &H11 + alvo.Length)
            w.Write(&H11) : w.Write(3) : w.Write(0) : w.Write(&H10) : w.Write(CByte(0))   ' VolumeID: fixed drive
            w.Write(alvo) : w.Write(CByte(0))            ' LocalBasePath, empty CommonPathSuffix
            For Each texto In {Description, IconLocation}
                w.Write(CShort(texto.Length)) : w.Write(texto.ToCharArray())
            Next
            w.Write(0)
        End Using
    End Sub
End Class
