Partial Class frmAbout
    Inherits System.Windows.Forms.Form
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents lblTrialVer As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblNumWords As System.Windows.Forms.Label
    Friend WithEvents menuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblCurTrans As System.Windows.Forms.Label
    Friend WithEvents lstDicts As System.Windows.Forms.ListBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lstDicts = New System.Windows.Forms.ListBox
        Me.lblCurTrans = New System.Windows.Forms.Label
        Me.menuMain = New System.Windows.Forms.MainMenu
        Me.lblNumWords = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblTrialVer = New System.Windows.Forms.Label
        Me.btnRegister = New System.Windows.Forms.Button
        Me.lblDevice = New System.Windows.Forms.Label
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(44, 4)
        Me.lblTitle.Size = New System.Drawing.Size(188, 20)
        Me.lblTitle.Text = "Selrazo CH-EN Dictionary"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.lblVersion.Location = New System.Drawing.Point(44, 28)
        Me.lblVersion.Size = New System.Drawing.Size(188, 20)
        Me.lblVersion.Text = "Version "
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCopyright
        '
        Me.lblCopyright.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.lblCopyright.Location = New System.Drawing.Point(44, 52)
        Me.lblCopyright.Size = New System.Drawing.Size(188, 20)
        Me.lblCopyright.Text = "© 2005 Selrazo LLC, Example Partner Co."
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lstDicts
        '
        Me.lstDicts.Location = New System.Drawing.Point(4, 112)
        Me.lstDicts.Size = New System.Drawing.Size(228, 67)
        '
        'lblCurTrans
        '
        Me.lblCurTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.lblCurTrans.Location = New System.Drawing.Point(8, 184)
        Me.lblCurTrans.Size = New System.Drawing.Size(224, 20)
        Me.lblCurTrans.Text = "Current Translation: "
        '
        'menuMain
        '
        '
        'lblNumWords
        '
        Me.lblNumWords.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.lblNumWords.Location = New System.Drawing.Point(8, 208)
        Me.lblNumWords.Size = New System.Drawing.Size(224, 20)
        Me.lblNumWords.Text = "Words in dictionary: "
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        '
        'lblTrialVer
        '
        Me.lblTrialVer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.lblTrialVer.Location = New System.Drawing.Point(8, 76)
        Me.lblTrialVer.Size = New System.Drawing.Size(164, 36)
        Me.lblTrialVer.Text = "You're using trial version"
        Me.lblTrialVer.Visible = False
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(172, 84)
        Me.btnRegister.Size = New System.Drawing.Size(60, 24)
        Me.btnRegister.Text = "Register"
        Me.btnRegister.Visible = False
        '
        'lblDevice
        '
        Me.lblDevice.Location = New System.Drawing.Point(8, 232)
        Me.lblDevice.Size = New System.Drawing.Size(224, 20)
        Me.lblDevice.Visible = False
        '
        'frmAbout
        '
        Me.BackColor = System.Drawing.Color.Lavender
        Me.Controls.Add(Me.lblDevice)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.lblTrialVer)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblNumWords)
        Me.Controls.Add(Me.lblCurTrans)
        Me.Controls.Add(Me.lstDicts)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblTitle)
        Me.Menu = Me.menuMain
        Me.MinimizeBox = False
        Me.Text = "About..."

    End Sub

End Class
