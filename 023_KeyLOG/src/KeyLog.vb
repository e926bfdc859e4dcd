Imports System.IO

''' <summary>The programs' text logs: one file per log name in a log folder.</summary>
Public Class KeyLog

    ''' <summary>
    ''' Appends the message as one entry to the file nome & ".txt" in pasta, creating the folder and
    ''' the file when they are missing. For example Log("C:\JOIN\LOG\", msg, "Erros SINC") writes to
    ''' C:\JOIN\LOG\Erros SINC.txt.
    ''' </summary>
    Public Sub Log(pasta As String, mensagem As String, nome As String)
        Directory.CreateDirectory(pasta)
        File.AppendAllText(Path.Combine(pasta, nome & ".txt"), mensagem & Environment.NewLine)
    End Sub

End Class
