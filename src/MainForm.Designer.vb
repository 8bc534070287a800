Partial Public Class MainForm

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdAbout As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents cmdAction As System.Windows.Forms.Button
    Friend WithEvents chkKeepFile As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.cmdAbout = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdAction = New System.Windows.Forms.Button
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.chkKeepFile = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(156, 68)
        Me.cmdBrowse.Text = "Browse"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(64, 40)
        Me.txtFileName.Size = New System.Drawing.Size(164, 22)
        Me.txtFileName.Text = ""
        '
        'cmdAbout
        '
        Me.cmdAbout.Location = New System.Drawing.Point(156, 216)
        Me.cmdAbout.Text = "About"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Size = New System.Drawing.Size(60, 256)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Silver
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.cmdAction)
        Me.Panel1.Controls.Add(Me.txtPassword)
        Me.Panel1.Location = New System.Drawing.Point(64, 100)
        Me.Panel1.Size = New System.Drawing.Size(164, 104)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.Text = "Your Password :"
        '
        'cmdAction
        '
        Me.cmdAction.Location = New System.Drawing.Point(84, 68)
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(8, 36)
        Me.txtPassword.PasswordChar = "?"c
        Me.txtPassword.Size = New System.Drawing.Size(148, 22)
        Me.txtPassword.Text = ""
        '
        'chkKeepFile
        '
        Me.chkKeepFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.chkKeepFile.Location = New System.Drawing.Point(64, 68)
        Me.chkKeepFile.Size = New System.Drawing.Size(80, 16)
        Me.chkKeepFile.Text = "Keep File ?"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label1.Location = New System.Drawing.Point(64, 20)
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.Text = "Your File :"
        '
        'InputPanel1
        '
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(234, 255)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkKeepFile)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdAbout)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Text = "::: VELDEVEX File Crypto :::"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

#End Region

End Class
