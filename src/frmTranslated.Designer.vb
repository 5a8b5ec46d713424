Partial Public Class frmTranslated
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents txtTranslated As System.Windows.Forms.TextBox
    Friend WithEvents menuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblTrans As System.Windows.Forms.Label
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtTranslated = New System.Windows.Forms.TextBox
        Me.menuMain = New System.Windows.Forms.MainMenu
        Me.lblTrans = New System.Windows.Forms.Label
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        '
        'txtTranslated
        '
        Me.txtTranslated.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.txtTranslated.Location = New System.Drawing.Point(4, 16)
        Me.txtTranslated.Multiline = True
        Me.txtTranslated.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTranslated.Size = New System.Drawing.Size(232, 248)
        Me.txtTranslated.Text = ""
        '
        'menuMain
        '
        Me.menuMain.MenuItems.Add(Me.mnuCopy)
        '
        'lblTrans
        '
        Me.lblTrans.Location = New System.Drawing.Point(4, 0)
        Me.lblTrans.Size = New System.Drawing.Size(104, 16)
        Me.lblTrans.Text = "Translation:"
        '
        'mnuCopy
        '
        Me.mnuCopy.Text = "Copy"
        '
        'frmTranslated
        '
        Me.BackColor = System.Drawing.Color.MistyRose
        Me.Controls.Add(Me.txtTranslated)
        Me.Controls.Add(Me.lblTrans)
        Me.Menu = Me.menuMain
        Me.MinimizeBox = False
        Me.Text = "Selrazo CH-EN Dictionary"

    End Sub

End Class
