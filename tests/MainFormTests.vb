Public Class MainFormTests
    Private Const Suffix As String = ".VELDEVEX.PDA.ENC"
    Private Const ErrorTitle As String = "VELDEVEX File Crypto"

    Private Shared Function TempFile(ByVal text As String) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, text)
        Return path
    End Function

    ' Picks a file with Browse and clicks the action button; returns the title of the box shown.
    Private Shared Function Act(ByVal form As MainForm, ByVal path As String, ByVal password As String) As String
        form.OpenFileDialog1.FileName = path
        CloseDialog(AddressOf form.cmdBrowse.PerformClick, True)
        form.txtPassword.Text = password
        Return CloseDialog(AddressOf form.cmdAction.PerformClick)
    End Function

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsControls()
        Assert.Equal("::: VELDEVEX File Crypto :::", CloseDialog(AddressOf MainForm.Main))
        Using form As New MainForm
            form.Show()
            Assert.True(form.Visible)
            Assert.Equal({"Your File :", "Keep File ?", "", "", "About", "", "Browse"},
                         form.Controls.Cast(Of Control).Select(Function(c) c.Text))
            Assert.Same(form.Panel1, form.txtPassword.Parent)
        End Using
    End Sub

    <Fact>
    Public Sub BrowseSetsTheActionFromTheChosenName()
        Using form As New MainForm
            form.Show()
            CloseDialog(AddressOf form.cmdBrowse.PerformClick)
            Assert.Equal("", form.txtFileName.Text)
            Assert.Equal("", form.cmdAction.Text)
            Assert.False(form.cmdAction.Enabled)

            For Each pair In {({"plain.txt", "Lock"}), ({"plain.txt" & Suffix, "Unlock"})}
                Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), pair(0))
                File.WriteAllText(path, "x")
                form.OpenFileDialog1.FileName = path
                Assert.Equal("Open", CloseDialog(AddressOf form.cmdBrowse.PerformClick, True))
                Assert.Equal(path, form.txtFileName.Text)
                Assert.Equal(pair(1), form.cmdAction.Text)
                Assert.True(form.cmdAction.Enabled)
                File.Delete(path)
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
            For Each keep As Boolean In {False, True}
                Dim path As String = TempFile("some text to lock")
                form.chkKeepFile.Checked = keep
                Assert.Equal("", Act(form, path, "secret"))
                Dim locked As Byte() = File.ReadAllBytes(path & Suffix)
                Assert.Equal(24, locked.Length)
                Assert.NotEqual(Text.Encoding.ASCII.GetBytes("some text to lock"), locked)
                Assert.Equal(keep, File.Exists(path))
                File.Delete(path)
                File.Delete(path & Suffix)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnlockGivesBackTheOriginalFileAndRemovesTheLockedOneUnlessKept()
        Using form As New MainForm
            form.Show()
            For Each keep As Boolean In {False, True}
                Dim path As String = TempFile("some text to lock")
                form.chkKeepFile.Checked = False
                Act(form, path, "secret")
                form.chkKeepFile.Checked = keep
                Assert.Equal("", Act(form, path & Suffix, "secret"))
                Assert.Equal("some text to lock", File.ReadAllText(path))
                Assert.Equal(keep, File.Exists(path & Suffix))
                File.Delete(path)
                File.Delete(path & Suffix)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnlockWithTheWrongPasswordShowsTheErrorAndDeletesNothing()
        Using form As New MainForm
            form.Show()
            Dim path As String = TempFile("some text to lock")
            Act(form, path, "secret")
            Assert.Equal(ErrorTitle, Act(form, path & Suffix, "wrong"))
            Assert.False(File.Exists(path))
            Assert.True(File.Exists(path & Suffix))
            File.Delete(path & Suffix)
        End Using
    End Sub
End Class
