' Stand-in for Excel, a host program that is not on this machine. CreateObject("Excel.Application")
' finds this class by its ProgId. It holds only what Form1 calls, opens no workbook and writes no
' Office encryption: SaveAs reports on standard output which passwords it was given.
Namespace Excel

    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal Filename As String) As Workbook
            If Not System.IO.File.Exists(Filename) Then Throw New System.IO.FileNotFoundException("ファイルが見つかりません", Filename)
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing,
                          Optional ByVal Password As String = "", Optional ByVal WriteResPassword As String = "")
            Console.WriteLine("Excel: saved " & Filename & " open password: " & Password & " write password: " & WriteResPassword)
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
