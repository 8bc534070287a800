''' <summary>
''' Drives MainForm through its buttons as a user would, with each dialog or message box it opens
''' shut by CloseDialog from a timer. xUnit builds a fresh instance per test, so each test gets its
''' own empty temp folder, which Dispose deletes. Act is the usual path: preset the file name,
''' accept Browse, type the password, then click the action and return the title of the box shown.
''' </summary>
Public Class MainFormTests
    Implements IDisposable
    ''' <summary>
    ''' Lock writes the file's path plus this suffix; a chosen name ending with it turns the action
    ''' into Unlock.
    ''' </summary>
    Private Const Suffix As String = ".VELDEVEX.PDA.ENC"
    ''' <summary>
    ''' Title of the box shown when the action fails, as for a missing file or a wrong password.
    ''' </summary>
    Private Const ErrorTitle As String = "VELDEVEX File Crypto"

    ' A folder of the test's own, with no images in it: Mono's file dialog makes thumbnails of the
    ' images in the folder it opens on a thread that can deadlock with the dialog's closing.
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    Private Function TempFile(ByVal name As String, ByVal text As String) As String
        ' Writes into the test's own folder, replacing any file of that name, and returns the full
        ' path.
        Dim file As String = Path.Combine(Folder, name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ' Picks a file with Browse and clicks the action button; returns the title of the box shown.
    Private Shared Function Act(ByVal form As MainForm, ByVal path As String, ByVal password As String) As String
        ' Set before Browse so that accepting the dialog takes this path as the chosen file.
        form.OpenFileDialog1.FileName = path
        CloseDialog(AddressOf form.cmdBrowse.PerformClick, True)
        form.txtPassword.Text = password
        ' An empty title means an untitled box, which the tests read as success.
        Return CloseDialog(AddressOf form.cmdAction.PerformClick)
    End Function

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsControls()
        ' Main runs the app's own message loop; closing the newly shown main window ends Main and
        ' yields its title.
        Assert.Equal("::: VELDEVEX File Crypto :::", CloseDialog(AddressOf MainForm.Main))
        Using form As New MainForm
            form.Show()
            Assert.True(form.Visible)
            ' Only the form's direct children are listed, in collection order; the password box
            ' sits inside Panel1, as the next assert shows.
            Assert.Equal({"Your File :", "Keep File ?", "", "", "About", "", "Browse"},
                         form.Controls.Cast(Of Control).Select(Function(c) c.Text))
            Assert.Same(form.Panel1, form.txtPassword.Parent)
        End Using
    End Sub

    <Fact>
    Public Sub BrowseSetsTheActionFromTheChosenName()
        Using form As New MainForm
            form.Show()
            form.OpenFileDialog1.InitialDirectory = Folder
            ' Cancelling Browse leaves no file chosen, so the action button stays blank and
            ' disabled.
            CloseDialog(AddressOf form.cmdBrowse.PerformClick)
            Assert.Equal("", form.txtFileName.Text)
            Assert.Equal("", form.cmdAction.Text)
            Assert.False(form.cmdAction.Enabled)

            ' Each pair is a file name and its expected caption: a name ending with Suffix gives
            ' Unlock, any other gives Lock.
            For Each pair In {({"plain.txt", "Lock"}), ({"plain.txt" & Suffix, "Unlock"})}
                form.OpenFileDialog1.FileName = TempFile(pair(0), "x")
                Assert.Equal("Open", CloseDialog(AddressOf form.cmdBrowse.PerformClick, True))
                Assert.Equal(form.OpenFileDialog1.FileName, form.txtFileName.Text)
                Assert.Equal(pair(1), form.cmdAction.Text)
                Assert.True(form.cmdAction.Enabled)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensTheSplashDialog()
        Using form As New MainForm
            form.Show()
            Assert.Equal("::: About :::", CloseDialog(AddressOf form.cmdAbout.PerformClick))
        End Using
    End Sub

    <Fact>
    Public Sub SoftKeyboardIsEnabledOnlyWhileThePasswordBoxHasFocus()
        Using form As New MainForm
            form.Show()
            form.txtPassword.Focus()
            ' DoEvents lets the focus change's events run before the keyboard state is read.
            Application.DoEvents()
            Assert.True(form.InputPanel1.Enabled)
            form.txtFileName.Focus()
            Application.DoEvents()
            Assert.False(form.InputPanel1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LockWritesTheLockedFileAndRemovesTheSourceUnlessKept()
        Using form As New MainForm
            form.Show()
            ' Set without Browse, for a file that doesn't exist, so the action shows the error
            ' box.
            form.txtFileName.Text = IO.Path.Combine(Folder, "missing.txt") ' typed, not browsed
            Assert.Equal(ErrorTitle, CloseDialog(AddressOf form.cmdAction.PerformClick))
            For Each keep As Boolean In {False, True}
                ' The Boolean makes the names "False.txt" then "True.txt", so each pass locks a
                ' fresh file.
                Dim path As String = TempFile(keep & ".txt", "some text to lock")
                form.chkKeepFile.Checked = keep
                Assert.Equal("", Act(form, path, "secret"))
                Dim locked As Byte() = File.ReadAllBytes(path & Suffix)
                ' 17 plain bytes lock to (17 \ 8 + 1) * 8 = 24 bytes.
                Assert.Equal(24, locked.Length)
                Assert.NotEqual(Text.Encoding.ASCII.GetBytes("some text to lock"), locked)
                Assert.Equal(keep, File.Exists(path))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnlockGivesBackTheOriginalFileAndRemovesTheLockedOneUnlessKept()
        Using form As New MainForm
            form.Show()
            For Each keep As Boolean In {False, True}
                Dim path As String = TempFile(keep & ".txt", "some text to lock")
                ' Locking without keep leaves only the locked file, so the unlock must recreate
                ' the plain one.
                form.chkKeepFile.Checked = False
                Act(form, path, "secret")
                form.chkKeepFile.Checked = keep
                Assert.Equal("", Act(form, path & Suffix, "secret"))
                Assert.Equal("some text to lock", File.ReadAllText(path))
                Assert.Equal(keep, File.Exists(path & Suffix))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnlockWithTheWrongPasswordShowsTheErrorAndDeletesNothing()
        Using form As New MainForm
            form.Show()
            Dim path As String = TempFile("plain.txt", "some text to lock")
            Act(form, path, "secret")
            Assert.Equal(ErrorTitle, Act(form, path & Suffix, "wrong"))
            ' The source stays gone after locking, and the failed unlock leaves the locked file in
            ' place.
            Assert.False(File.Exists(path))
            Assert.True(File.Exists(path & Suffix))
        End Using
    End Sub
End Class
