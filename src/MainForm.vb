' Main window of a file lock and unlock tool: the user picks a file, types a password, and one
' action button either encrypts or decrypts it. AssignCommandAction sets the button's mode from
' the file-name suffix, and cmdAction_Click reads that mode to choose a branch. The chosen file is
' read whole and passed with the password to ZalteVoLIB, and the result is written beside it. The
' text fields are then cleared, and the source file is deleted unless the keep box is checked.
Imports System.IO
Imports Microsoft.WindowsCE.Forms
Imports System.Data.SqlClient
Imports System.Text.ASCIIEncoding
Imports System.Math
Imports System.Security.Cryptography
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New MainForm)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        OpenFileDialog1.ShowDialog()
        txtFileName.Text = OpenFileDialog1.FileName
        AssignCommandAction()
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbout.Click
        Dim mySplash As New Splash
        mySplash.ShowDialog()
        mySplash.Dispose()
    End Sub

    ''' <summary>
    ''' The mode comes from the 17-character suffix: "a.txt.VELDEVEX.PDA.ENC" gives Unlock, "a.txt"
    ''' gives Lock, and an empty name disables the button.
    ''' </summary>
    Private Sub AssignCommandAction()
        If Strings.Right(Me.txtFileName.Text, 17) = ".VELDEVEX.PDA.ENC" Then
            Me.cmdAction.Text = "Unlock"
            Me.cmdAction.Enabled = True
        ElseIf Me.txtFileName.Text = "" Then
            Me.cmdAction.Text = ""
            Me.cmdAction.Enabled = False
        Else
            Me.cmdAction.Text = "Lock"
            Me.cmdAction.Enabled = True
        End If
    End Sub

    Private Sub CleanUp()
        Me.txtFileName.Text = ""
        Me.txtPassword.Text = ""
        AssignCommandAction()
    End Sub

    Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click
        ' Recomputing here makes the branch match the current text, even if the name was typed by
        ' hand.
        AssignCommandAction()
        Dim FilePath As String = Me.txtFileName.Text
        Dim oFileStream As FileStream = Nothing
        Dim FileOutput As String
        Try
            oFileStream = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            ' An upper bound of Length - 1 gives an array of exactly Length bytes, so the whole
            ' file is buffered.
            Dim oFileBytes(oFileStream.Length - 1) As Byte
            'read file bytes
            oFileStream.Read(oFileBytes, 0, oFileStream.Length)

            'close file
            oFileStream.Close()

            If Me.cmdAction.Text = "Unlock" Then
                ' Stripping the suffix restores the plain name, so "a.txt.VELDEVEX.PDA.ENC"
                ' becomes "a.txt"; FileMode.Create overwrites any existing file.
                FileOutput = Strings.Left(FilePath, FilePath.Length - 17)

                Dim DecryptedBytes() As Byte = ZalteVoLIB.Decrypt(Me.txtPassword.Text, oFileBytes)

                oFileStream = New FileStream(FileOutput, FileMode.Create, FileAccess.Write)

                oFileStream.Write(DecryptedBytes, 0, DecryptedBytes.Length)
                Me.txtFileName.Text = FileOutput

                MessageBox.Show("File Successfully Decrypted")

                ' FilePath was captured before this, so clearing the text box does not change
                ' which file is deleted.
                CleanUp()
                If Me.chkKeepFile.Checked = False Then
                    IO.File.Delete(FilePath)
                End If
                AssignCommandAction()
            ElseIf Me.cmdAction.Text = "Lock" Then
                FileOutput = FilePath & ".VELDEVEX.PDA.ENC"

                Dim EncryptedBytes() As Byte = ZalteVoLIB.Encrypt(Me.txtPassword.Text, oFileBytes)

                oFileStream = New FileStream(FileOutput, FileMode.Create, FileAccess.Write)

                oFileStream.Write(EncryptedBytes, 0, EncryptedBytes.Length)
                Me.txtFileName.Text = FileOutput

                MessageBox.Show("File Successfully Encrypted")

                CleanUp()
                If Me.chkKeepFile.Checked = False Then
                    IO.File.Delete(FilePath)
                End If
                AssignCommandAction()
            End If
        Catch xcpt As Exception
            ' Any failure skips CleanUp, so the name and password stay filled in for another
            ' attempt.
            MessageBox.Show(xcpt.Message, "VELDEVEX File Crypto", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            ' Closes whichever stream was opened last, which is the output stream when a branch
            ' ran.
            If oFileStream IsNot Nothing Then oFileStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The on-screen keyboard is shown only while the password box has focus.
    ''' </summary>
    Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
        InputPanel1.Enabled = True

    End Sub

    Private Sub txtPassword_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.LostFocus
        InputPanel1.Enabled = False
    End Sub

End Class
