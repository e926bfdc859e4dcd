' Stand-in for the ERP's own program (JOIN.exe), which is not rebuilt here, and for the Windows
' installers the installer starts (msiexec, dotNetFx, uninfe.exe): it says what it was started
' with and ends at once with exit code 0.
Module Join
    Sub Main(args As String())
        Console.WriteLine("JOIN stand-in: " & String.Join(" ", args))
    End Sub
End Module
