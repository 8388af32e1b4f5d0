' Stand-in for the mail client, a host program that Mono cannot shell-execute here. Form1's
' unqualified Process.Start finds this class before System.Diagnostics.Process; each mailto: draft
' it receives is printed on standard output, one line a draft.
Public Class Process
    Public Shared Sub Start(ByVal fileName As String)
        Console.WriteLine(fileName)
    End Sub
End Class
