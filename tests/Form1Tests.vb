Imports System.Reflection

' Form1 made and shown as the program does; the message boxes it opens are closed by a timer
' that records what they said.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a fresh instance of this class, so the form, captured output, message list and
''' temp folder below are new for every test, and Dispose tears them down. Test parallelization is
''' disabled because every instance redirects the process-wide Console and shares the clipboard and
''' saved settings.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly Form As New SetZipPW.Form1
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Collects everything written to Console. The mail-draft Process.Start and the Excel and Word
    ''' saves write their results here, and Drafts and the save assertions read it back.
    ''' </summary>
    Private ReadOnly Output As New StringWriter
    ''' <summary>
    ''' This WinForms timer ticks on the UI thread even while a modal message box runs its own
    ''' message loop. That is what lets CloseMessageBoxes dismiss dialogs that would otherwise block
    ''' the test.
    ''' </summary>
    Private ReadOnly Closer As New Timer With {.Interval = 100}
    ''' <summary>
    ''' A random subfolder under the temp path, so files from different tests never collide.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Console.SetOut(Output)
        AddHandler Closer.Tick, AddressOf CloseMessageBoxes
        Closer.Start()
        Form.Show()
        ' These are set after Show, so they override whatever the form restored when it was shown.
        ' Otherwise mail drafts and the password level could carry over from saved settings.
        Form.chkMailer.Checked = False
        Form.cmbPWLevel.SelectedIndex = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer.Dispose()
        Form.Dispose()
        ' Puts Console back on real standard output. AutoFlush is set so later writes are not held
        ' in a buffer.
        Console.SetOut(New StreamWriter(Console.OpenStandardOutput()) With {.AutoFlush = True})
        Directory.Delete(Folder, True)
    End Sub

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        ' The open forms are matched by the dialog's runtime type name. ToList takes a snapshot
        ' first, because closing a box while enumerating OpenForms would change the collection.
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            ' The dialog's text is read from a private field by reflection. The recorded messages
            ' keep the order in which the boxes appeared.
            Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    Private Function MakeFile(name As String) As String
        Dim file As String = Path.Combine(Folder, name)
        System.IO.File.WriteAllText(file, "data")
        Return file
    End Function

    Private Function MakeZip(name As String, Optional password As String = Nothing) As String
        Dim file As String = Path.Combine(Folder, name)
        Using zip As New Ionic.Zip.ZipFile
            zip.Password = password
            zip.AddEntry("a.txt", "first")
            zip.AddEntry("b.txt", "second")
            zip.Save(file)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Simulates a drag and drop of a single path. It invokes the form's protected OnDragDrop with
    ''' a FileDrop DataObject, so no real mouse drag is needed.
    ''' </summary>
    Private Sub Drop(file As String)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {file})
        GetType(Form).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form,
            {New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
    End Sub

    Private Sub Execute()
        Form.btnSetPW.PerformClick()
        ' Pumps pending window messages, so work queued by the click has run before the test
        ' asserts.
        Application.DoEvents()
    End Sub

    Private Function Drafts() As String()
        ' Splits the captured output on LF and keeps only the lines that begin with mailto:. Each
        ' of those lines is one draft.
        Return Output.ToString().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("mailto:")).ToArray()
    End Function

    <Fact>
    Public Sub DropChoosesFileAndMakesPasswordsForItsType()
        Drop(MakeFile("Book.XLSX"))
        Assert.Equal("読み取りPW", Form.Label1.Text)
        Assert.Equal("書き出しPW", Form.Label2.Text)
        Assert.True(Form.TextPW2.Enabled)
        Dim first As String = Form.TextPW1.Text
        ' An Excel file gets a second, write password. A ZIP below gets none, and that field is
        ' disabled and cleared.
        Assert.NotEqual("", Form.TextPW2.Text)

        Dim zip As String = MakeZip("a.zip")
        Drop(zip)
        Assert.Equal(zip, Form.LabelZIPFile.Text)
        Assert.Equal("", Form.Label1.Text)
        Assert.False(Form.TextPW2.Enabled)
        Assert.Equal("", Form.TextPW2.Text)
        ' Dropping another file generates a new first password rather than keeping the previous
        ' one.
        Assert.NotEqual(first, Form.TextPW1.Text)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub DropOfAnotherTypeIsRefusedAndClearsTheFile()
        Drop(MakeFile("a.docx"))
        Drop(MakeFile("notes.txt"))
        Assert.Equal("", Form.LabelZIPFile.Text)
        Assert.StartsWith("処理可能ファイル(ZIP,Word,Excel)ではないようです", Assert.Single(Messages))
    End Sub

    <Fact>
    Public Sub PasswordRulesFollowTheChosenLevel()
        Form.btnGenPW.PerformClick()
        ' Level 0 produces a password of 10 to 14 characters.
        Assert.InRange(Form.TextPW1.Text.Length, 10, 14)

        Form.cmbPWLevel.SelectedIndex = 1
        Form.txtPWPreset.Text = "Team"
        Form.btnGenPW.PerformClick()
        ' Level 1 is the preset followed by today's date as yyyyMMdd, for example Team20240101.
        Assert.Equal("Team" & Today.ToString("yyyyMMdd"), Form.TextPW1.Text)

        Form.cmbPWLevel.SelectedIndex = 2
        Form.txtPWPreset.Text = " "
        Form.btnGenPW.PerformClick()
        ' At level 2, a preset that is only whitespace is replaced by SetZipPW, and that value is
        ' written back into the preset box.
        Assert.Equal("SetZipPW", Form.TextPW1.Text)
        Assert.Equal("SetZipPW", Form.txtPWPreset.Text)
    End Sub

    <Fact>
    Public Sub CopyPutsOneOrBothPasswordsOnTheClipboard()
        Clipboard.SetText("before")
        Form.TextPW1.Text = ""
        Form.btnPWCopy.PerformClick()
        ' An empty first password leaves the clipboard untouched.
        Assert.Equal("before", Clipboard.GetText())

        Form.TextPW1.Text = "one"
        Form.TextPW2.Text = ""
        Form.btnPWCopy.PerformClick()
        Assert.Equal("one", Clipboard.GetText())

        Form.TextPW2.Text = "two"
        Form.btnPWCopy.PerformClick()
        ' When both passwords are present, they are joined by CRLF.
        Assert.Equal("one" & vbCrLf & "two", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub ZipGetsEveryEntryEncryptedWithTheFirstPassword()
        Dim file As String = MakeZip("plain.zip")
        Drop(file)
        Dim password As String = Form.TextPW1.Text
        Execute()

        Assert.StartsWith("パスワードを設定しました", Assert.Single(Messages))
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(file)
            Assert.Equal(2, zip.Count)
            For Each entry As Ionic.Zip.ZipEntry In zip
                Assert.Equal(Ionic.Zip.EncryptionAlgorithm.WinZipAes256, entry.Encryption)
                ' Each entry must refuse extraction without a password but extract with the
                ' generated one.
                Assert.ThrowsAny(Of Exception)(Sub() entry.Extract(Stream.Null))
                entry.ExtractWithPassword(Stream.Null, password)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ZipWithAnEncryptedEntryIsRefusedAndLeftUntouched()
        Dim file As String = MakeZip("locked.zip", "old")
        Dim before As Byte() = System.IO.File.ReadAllBytes(file)
        Form.chkMailer.Checked = True
        Drop(file)
        Execute()

        Assert.Equal("既にパスワードのかかった ZIP ファイルです", Assert.Single(Messages))
        ' The byte-for-byte comparison proves the file was not rewritten. No drafts appear, even
        ' though mail drafts are enabled.
        Assert.Equal(before, System.IO.File.ReadAllBytes(file))
        Assert.Empty(Drafts())
    End Sub

    <Fact>
    Public Sub ExecuteChecksFileAndPasswordFirst()
        Execute()
        Form.TextPW1.Text = "pw"
        Form.LabelZIPFile.Text = Path.Combine(Folder, "notes.txt")
        Execute()
        Dim file As String = MakeZip("a.zip")
        Drop(file)
        Form.TextPW1.Text = "  "
        Execute()

        ' The checks run in this order: no file, unsupported type, blank password. A password made
        ' only of spaces counts as blank, and the ZIP stays unencrypted.
        Assert.Equal({"処理するファイルが指定されていません", "処理対象外のファイルが指定されています", "パスワードが指定されていません"}, Messages)
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(file)
            Assert.False(zip.Entries.Any(Function(entry) entry.UsesEncryption))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndComeBack()
        Form.chkMailer.Checked = True
        Form.cmbPWLevel.SelectedIndex = 1
        ' The random folder name makes the preset unique to this test. Reload then rereads
        ' settings from storage, so the new form sees only values that were actually saved when
        ' they changed.
        Dim preset As String = Path.GetFileName(Folder)
        Form.txtPWPreset.Text = preset
        SetZipPW.My.MySettings.Default.Reload()

        Using again As New SetZipPW.Form1
            again.Show()
            Assert.True(again.chkMailer.Checked)
            Assert.Equal(1, again.cmbPWLevel.SelectedIndex)
            Assert.Equal(preset, again.txtPWPreset.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExcelAndWordSaveWithBothPasswords()
        Drop(MakeFile("Book.xlsx"))
        Form.TextPW1.Text = "open1"
        Form.TextPW2.Text = "write1"
        Execute()
        Drop(MakeFile("Letter.doc"))
        Form.TextPW1.Text = "open2"
        Form.TextPW2.Text = "write2"
        Execute()

        Assert.All(Messages, Sub(message) Assert.StartsWith("パスワードを設定しました", message))
        Assert.Equal(2, Messages.Count)
        ' Word prints the full path, so Contains matches the file name and passwords at its tail.
        Assert.Contains("Book.xlsx open password: open1 write password: write1", Output.ToString())
        Assert.Contains("Letter.doc open password: open2 write password: write2", Output.ToString())
    End Sub

    <Fact>
    Public Sub MissingExcelOrWordFileFailsWithoutDrafts()
        Form.chkMailer.Checked = True
        For Each name As String In {"Gone.xls", "Gone.docx"}
            Dim file As String = MakeFile(name)
            Drop(file)
            ' The file is deleted after the drop, so the Open call throws FileNotFoundException.
            ' That produces the failure message and no drafts.
            System.IO.File.Delete(file)
            Execute()
        Next

        Assert.Equal(2, Messages.Count)
        Assert.All(Messages, Sub(message) Assert.StartsWith("ファイルの処理に失敗しました", message))
        Assert.Empty(Drafts())
    End Sub

    <Fact>
    Public Sub MailDraftsCarryTheEscapedFileNameAndPassword()
        Form.chkMailer.Checked = True
        Drop(MakeZip("a&b%c#.zip"))
        Form.TextPW1.Text = "p&w%1#"
        Execute()

        ' In the drafts, & becomes %26, % becomes %25, # becomes %23 and line breaks become
        ' %0D%0A, while the Japanese text passes through unescaped. The file draft comes first,
        ' then the password draft.
        Assert.Equal({"mailto:?subject=ファイル送付のご案内&body=ファイル【a%26b%25c%23.zip】をお送りします。%0D%0Aパスワードは別送します。%0D%0A",
                      "mailto:?subject=パスワード送付のご案内&body=別送しましたファイルのパスワードは【p%26w%251%23】です。%0D%0A"}, Drafts())
    End Sub

    <Fact>
    Public Sub MailDraftForExcelOrWordTellsTheWritePassword()
        Form.chkMailer.Checked = True
        Drop(MakeFile("Book.xls"))
        Form.TextPW1.Text = "r"
        Form.TextPW2.Text = "w=#1"
        Execute()
        Form.TextPW2.Text = ""
        Execute()

        Dim sent As String() = Drafts()
        ' Each Execute yields two drafts, so sent(1) and sent(3) are the password drafts. In the
        ' first, = becomes %3D. In the second, the empty write password gives the "not set"
        ' sentence instead.
        Assert.Equal(4, sent.Length)
        Assert.EndsWith("読み取りパスワードは【r】です。%0D%0A書き出しパスワードは【w%3D%231】です。%0D%0A", sent(1))
        Assert.EndsWith("書き出しパスワードは設定していません。%0D%0A", sent(3))
    End Sub
End Class
