' A Windows form that takes one ZIP, Word or Excel file, fills in generated passwords and writes
' them into the file. ZIP entries are encrypted with AES-256 through Ionic.Zip, and Office files
' are set by driving Excel or Word over late-bound COM. The chosen path lives in
' LabelZIPFile.Text, the read password in TextPW1 and the write password in TextPW2 (Office only),
' and every step reads these controls rather than taking parameters. In this file the path is set
' through SetFileName, which also enables or clears TextPW2 to match the file type. After a
' successful set, StartMail can open two mail drafts, and the password mode and preset are saved
' to My.Settings as soon as they change.
Imports System.IO
Public Class Form1
    ''' <summary>
    ''' One instance serves every GetPW call, so consecutive passwords come from one random
    ''' sequence.
    ''' </summary>
    Public cRandam As New Random

    ''' <summary> 処理実行 </summary>
    Private Sub btnSetPW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetPW.Click

        Dim blnSetFin As Boolean = False

        ' Only the path and the first password are required, so a blank TextPW2 still lets an
        ' Office set go ahead.
        If LabelZIPFile.Text = "" Then
            MsgBox("処理するファイルが指定されていません")
            Exit Sub

        ElseIf Trim(TextPW1.Text) = "" Then
            MsgBox("パスワードが指定されていません", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "中断")
            Exit Sub

        End If

        ' The extension is compared lower-cased, so FILE.XLSX goes to Excel. An unlisted type
        ' leaves blnSetFin False, so no mail is started.
        Select Case Path.GetExtension(LabelZIPFile.Text).ToLower
            Case ".zip"
                blnSetFin = SetZipPass()
            Case ".xls", ".xlsx"
                blnSetFin = SetExcelPass()
            Case ".doc", ".docx"
                blnSetFin = SetWordPass()
            Case Else
                MsgBox("処理対象外のファイルが指定されています", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "終了")

        End Select

        ' Mail drafts open only when the chosen setter reported success, and the extension is
        ' passed so StartMail picks the ZIP or Office wording.
        If blnSetFin And chkMailer.Checked Then StartMail(Path.GetExtension(LabelZIPFile.Text).ToLower)

    End Sub

    Public Function SetZipPass() As Boolean

        SetZipPass = False

        Try
            ' The archive is read from the chosen path and saved back over the same path, so the
            ' original file is replaced.
            Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(LabelZIPFile.Text)
                zip.Encryption = Ionic.Zip.EncryptionAlgorithm.WinZipAes256

                Dim iEntry As Ionic.Zip.ZipEntry
                ' Every entry is checked before any is changed, so an archive with even one
                ' encrypted entry is left as it was and the function returns False.
                For Each iEntry In zip
                    If iEntry.UsesEncryption Then
                        MsgBox("既にパスワードのかかった ZIP ファイルです", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "中断")
                        Exit Function
                    End If
                Next

                For Each iEntry In zip
                    ' The ZipFile's Encryption reaches only entries added later, so each entry takes it.
                    iEntry.Encryption = zip.Encryption
                    iEntry.Password = TextPW1.Text
                Next

                zip.Save(LabelZIPFile.Text)

                MsgBox("パスワードを設定しました" & vbCrLf & "設定したパスワードを記録してください", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "終了")
                SetZipPass = True


            End Using

        Catch ex As Exception
            ' Any read, encryption or save error is shown in full, and the function returns False.
            MsgBox(ex.ToString)
        End Try

    End Function

    '*****************************************************************************************************************
    '最低限のオブジェクト処理ではエラーとなるため、見出し部分も記載しておく
    '7zで圧縮してあるファイルはエラーとなるみたい
    'ステータスの状況などパスワードを掛けてある場合は VB で制御できない
    Public Function SetExcelPass() As Boolean

        SetExcelPass = False

        ' Excel is started through COM and held as Object, so the members used below are resolved
        ' at run time.
        Dim AppEx As Object = CreateObject("Excel.Application", "")
        Dim BookAct As Object
        With AppEx
            Try
                .Visible = True
                ' Alerts are turned off so that SaveAs over the existing file does not stop for a
                ' prompt.
                .DisplayAlerts = False

                BookAct = .Workbooks.Open(LabelZIPFile.Text)

                ' The SaveAs arguments are positional: file name, format left at its default, open
                ' password from TextPW1, then write-reservation password from TextPW2.
                BookAct.SaveAs(LabelZIPFile.Text, , TextPW1.Text, TextPW2.Text)

                BookAct.Close()
                .Quit()

                .DisplayAlerts = True

                MsgBox("パスワードを設定しました" & vbCrLf & "設定したパスワードを記録してください", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "終了")
                SetExcelPass = True

            Catch ex As Exception
                MsgBox("ファイルの処理に失敗しました" & vbCrLf & Err.Description, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "終了")
                ' Excel is quit on failure too, so the instance started above does not stay
                ' running, and the return value stays False.
                .Quit()
            End Try

        End With

    End Function

    '*****************************************************************************************************************
    '最低限のオブジェクト処理ではエラーとなるため、見出し部分も記載しておく
    Public Function SetWordPass() As Boolean

        SetWordPass = False

        Dim AppWd As Object = CreateObject("Word.Application", "")
        Dim DocAct As Object

        With AppWd
            Try
                .Visible = True
                .DisplayAlerts = False

                DocAct = .Documents.Open(LabelZIPFile.Text)

                ' Password is needed to open the document and WritePassword to save changes to it.
                ' Both take effect on the Save below, which writes to the same path.
                DocAct.Password = TextPW1.Text
                DocAct.WritePassword = TextPW2.Text

                DocAct.Save()
                DocAct.Close()

                .Quit()

                .DisplayAlerts = True

                MsgBox("パスワードを設定しました" & vbCrLf & "設定したパスワードを記録してください", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "終了")
                SetWordPass = True

            Catch ex As Exception
                MsgBox("ファイルの処理に失敗しました" & vbCrLf & Err.Description, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "終了")
                ' Word is quit on failure as well, and the function returns False.
                .Quit()
            End Try

        End With


    End Function

    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' ファイルが落とされた場合は Drop を許可する
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' A Copy effect lets the drop go through, while None blocks DragDrop for data that is
            ' not files.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        Dim filenames() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        ' Only the first of several dropped files is used, and a message is shown if its type is
        ' unsupported.
        SetFileName(filenames(0), True)

    End Sub

    Private Sub btnGenPW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenPW.Click

        SetPW()

    End Sub

    Private Sub btnPWCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPWCopy.Click

        ' Nothing is copied without a read password. When a write password exists, the two go on
        ' separate lines with the read password first.
        If TextPW1.Text = "" Then
            Exit Sub
        ElseIf TextPW2.Text = "" Then
            Clipboard.SetText(TextPW1.Text)
        Else
            Clipboard.SetText(TextPW1.Text & vbCrLf & TextPW2.Text)
        End If

    End Sub

    Private Sub SetFileName(ByVal FName As String, ByVal ShowMsg As Boolean)

        ' The label is set first because every check below, and every later step, reads the path
        ' from it.
        LabelZIPFile.Text = FName

        If Path.GetExtension(LabelZIPFile.Text).ToLower <> ".zip" And
           Path.GetExtension(LabelZIPFile.Text).ToLower <> ".doc" And
           Path.GetExtension(LabelZIPFile.Text).ToLower <> ".docx" And
           Path.GetExtension(LabelZIPFile.Text).ToLower <> ".xls" And
           Path.GetExtension(LabelZIPFile.Text).ToLower <> ".xlsx" Then
            If ShowMsg Then MsgBox("処理可能ファイル(ZIP,Word,Excel)ではないようです" & vbCrLf _
                                   & "対象ファイル .zip .doc .docx .xls .xlsx", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "警告")
            ' Clearing the label makes btnSetPW_Click refuse to run until a supported file is
            ' chosen.
            LabelZIPFile.Text = ""
        Else

            ' ZIP takes a single password, so the second box is disabled and emptied, and SetPW
            ' then fills only TextPW1.
            If Path.GetExtension(LabelZIPFile.Text).ToLower = ".zip" Then
                Label1.Text = ""
                Label2.Text = ""
                TextPW2.Enabled = False
                TextPW2.Text = ""
            Else
                Label1.Text = "読み取りPW"
                Label2.Text = "書き出しPW"
                TextPW2.Enabled = True
            End If

            SetPW()

        End If

    End Sub

    Private Sub SetPW()

        TextPW1.Text = GetPW()
        ' A disabled TextPW2 is left as it is, which for ZIP means empty.
        If TextPW2.Enabled Then TextPW2.Text = GetPW()

    End Sub

    Public Function GetPW() As String

        Select Case cmbPWLevel.SelectedIndex

            Case 1, 2
                ' Modes 1 and 2 need preset text. A blank preset is replaced by SetZipPW, and that
                ' change is saved through txtPWPreset_TextChanged.
                If Trim(txtPWPreset.Text) = "" Then txtPWPreset.Text = "SetZipPW"

        End Select

        Select Case cmbPWLevel.SelectedIndex

            Case 1  '日付を追加
                ' The result is the preset followed by the current day as eight digits in yyyyMMdd
                ' order.
                GetPW = txtPWPreset.Text & Format(Today(), "yyyyMMdd")

            Case 2  '固定文字
                GetPW = txtPWPreset.Text

            ' Index 0 falls here, and so does any other index, including -1 when nothing is
            ' selected.
            Case Else ' 標準
                Dim passlength As Integer = cRandam.Next(10, 15)
                ' The upper bound of Next is exclusive, so the length is 10 to 14. CInt rounds
                ' passlength/3 so that 10 gives 3, 11 to 13 give 4 and 14 gives 5. The second
                ' argument, the minimum count of non-alphanumeric characters, therefore ranges
                ' from 2 to 4.
                Dim alphacount As Integer = cRandam.Next(2, CInt(passlength / 3))
                GetPW = System.Web.Security.Membership.GeneratePassword(passlength, alphacount)

        End Select

    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        chkMailer.Checked = My.Settings.RecMailer
        cmbPWLevel.SelectedIndex = My.Settings.PWLevel

        If cmbPWLevel.SelectedIndex = 0 Then
            txtPWPreset.Visible = False
        Else
            txtPWPreset.Visible = True
            txtPWPreset.Text = My.Settings.PWPreset
        End If

        ' Element 0 is the program path, so a count above one means a file was passed. Its type is
        ' checked silently, with no message.
        If UBound(System.Environment.GetCommandLineArgs) > 0 Then SetFileName(System.Environment.GetCommandLineArgs(1), False)

    End Sub

    Public Sub StartMail(ByVal strFileType As String)

        Dim strMailBody As String
        Dim strMailExPass As String

        ' The percent sign is escaped first so that the %XX sequences from the later replacements
        ' are not escaped again. For example, a&b%.zip becomes a&b%25.zip and then a%26b%25.zip.
        ' Each of these characters would otherwise break the mailto query.
        Dim strSetFName As String = Replace(Path.GetFileName(LabelZIPFile.Text), "%", "%25")
        strSetFName = Replace(strSetFName, "&", "%26")
        strSetFName = Replace(strSetFName, "=", "%3D")
        strSetFName = Replace(strSetFName, "?", "%3F")
        strSetFName = Replace(strSetFName, ",", "%2C")
        strSetFName = Replace(strSetFName, "#", "%23")

        ' The first draft names the file only. %0D%0A is a line break in the mailto body.
        Process.Start("mailto:?subject=ファイル送付のご案内&body=ファイル【" & strSetFName & "】をお送りします。%0D%0A" & "パスワードは別送します。%0D%0A")

        strMailBody = ""
        strMailExPass = ""
        ' ZIP has one password. Office files report both, or state that no write password was set
        ' when TextPW2 is blank.
        If strFileType = ".zip" Then
            strMailBody = "別送しましたファイルのパスワードは【" & TextPW1.Text & "】です。"
        Else
            strMailBody = "読み取りパスワードは【" & TextPW1.Text & "】です。"
            If TextPW2.Text = "" Then
                strMailExPass = "書き出しパスワードは設定していません。"
            Else
                strMailExPass = "書き出しパスワードは【" & TextPW2.Text & "】です。"
            End If
        End If

        ' The same escaping is applied in the same order as for the file name, because passwords
        ' from GetPW can contain these symbols.
        strMailBody = Replace(strMailBody, "%", "%25")
        strMailBody = Replace(strMailBody, "&", "%26")
        strMailBody = Replace(strMailBody, "=", "%3D")
        strMailBody = Replace(strMailBody, "?", "%3F")
        strMailBody = Replace(strMailBody, ",", "%2C")
        strMailBody = Replace(strMailBody, "#", "%23")

        strMailExPass = Replace(strMailExPass, "%", "%25")
        strMailExPass = Replace(strMailExPass, "&", "%26")
        strMailExPass = Replace(strMailExPass, "=", "%3D")
        strMailExPass = Replace(strMailExPass, "?", "%3F")
        strMailExPass = Replace(strMailExPass, ",", "%2C")
        strMailExPass = Replace(strMailExPass, "#", "%23")

        If strFileType = ".zip" Then
            ' The second draft carries the passwords, so the file notice and its passwords go out
            ' as separate messages.
            Process.Start("mailto:?subject=パスワード送付のご案内&body=" & strMailBody & "%0D%0A")
        Else
            Process.Start("mailto:?subject=パスワード送付のご案内&body=" & _
                          "別送しましたファイルのパスワードをご連絡します。%0D%0A" & _
                          strMailBody & "%0D%0A" & _
                          strMailExPass & "%0D%0A")
        End If

    End Sub


    Private Sub chkMailer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMailer.CheckedChanged
        ' The setting is saved at once, so the choice survives a restart and is read back in
        ' Form1_Load.
        My.Settings.RecMailer = chkMailer.Checked
        My.Settings.Save()
    End Sub

    Private Sub cmbPWLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPWLevel.SelectedIndexChanged

        ' The mode is saved immediately. Index 0 hides the preset box, and other modes show it
        ' with the saved preset.
        My.Settings.PWLevel = cmbPWLevel.SelectedIndex
        My.Settings.Save()

        If cmbPWLevel.SelectedIndex = 0 Then
            txtPWPreset.Visible = False
        Else
            txtPWPreset.Visible = True
            txtPWPreset.Text = My.Settings.PWPreset
        End If

    End Sub

    Private Sub txtPWPreset_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWPreset.TextChanged

        ' Every change is saved as it happens, so PWPreset holds the latest text for the next
        ' start.
        My.Settings.PWPreset = txtPWPreset.Text
        My.Settings.Save()

    End Sub
End Class
