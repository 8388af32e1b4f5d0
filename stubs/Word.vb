' Stand-in for Word, a host program that is not on this machine. CreateObject("Word.Application")
' finds this class by its ProgId. It holds only what Form1 calls, opens no document and writes no
' Office encryption: Save reports on standard output which passwords the document was given.
Namespace Word

    <System.Runtime.InteropServices.ProgId("Word.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean
        Public ReadOnly Property Documents As New Documents

        Public Sub Quit()
        End Sub
    End Class

    Public Class Documents
        Public Function Open(ByVal FileName As String) As Document
            If Not System.IO.File.Exists(FileName) Then Throw New System.IO.FileNotFoundException("ファイルが見つかりません", FileName)
            Return New Document With {.FullName = FileName}
        End Function
    End Class

    Public Class Document
        Public Property FullName As String
        Public Property Password As String = ""
        Public Property WritePassword As String = ""

        Public Sub Save()
            Console.WriteLine("Word: saved " & FullName & " open password: " & Password & " write password: " & WritePassword)
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
