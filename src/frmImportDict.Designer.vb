Partial Public Class frmImportDict
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents pBar As System.Windows.Forms.ProgressBar
    Public WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents cmbTranslation As System.Windows.Forms.ComboBox
    Friend WithEvents lblTranslation As System.Windows.Forms.Label
    Friend WithEvents menuMain As System.Windows.Forms.MainMenu
    Friend WithEvents dlgChooseFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents cbDeleteAfterImport As System.Windows.Forms.CheckBox
    Friend WithEvents cbDeleteOther As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pBar = New System.Windows.Forms.ProgressBar
        Me.lblMsg = New System.Windows.Forms.Label
        Me.lblWait = New System.Windows.Forms.Label
        Me.cmbTranslation = New System.Windows.Forms.ComboBox
        Me.lblTranslation = New System.Windows.Forms.Label
        Me.menuMain = New System.Windows.Forms.MainMenu
        Me.btnImport = New System.Windows.Forms.Button
        Me.dlgChooseFile = New System.Windows.Forms.OpenFileDialog
        Me.cbDeleteAfterImport = New System.Windows.Forms.CheckBox
        Me.cbDeleteOther = New System.Windows.Forms.CheckBox
        '
        'pBar
        '
        Me.pBar.Location = New System.Drawing.Point(4, 140)
        Me.pBar.Size = New System.Drawing.Size(232, 20)
        Me.pBar.Visible = False
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(4, 116)
        Me.lblMsg.Size = New System.Drawing.Size(232, 20)
        Me.lblMsg.Visible = False
        '
        'lblWait
        '
        Me.lblWait.Location = New System.Drawing.Point(4, 92)
        Me.lblWait.Size = New System.Drawing.Size(232, 20)
        Me.lblWait.Text = "Please Wait..."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblWait.Visible = False
        '
        'cmbTranslation
        '
        Me.cmbTranslation.Location = New System.Drawing.Point(78, 8)
        Me.cmbTranslation.Size = New System.Drawing.Size(156, 21)
        '
        'lblTranslation
        '
        Me.lblTranslation.Location = New System.Drawing.Point(6, 8)
        Me.lblTranslation.Size = New System.Drawing.Size(68, 28)
        Me.lblTranslation.Text = "Create translation:"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(152, 44)
        Me.btnImport.Size = New System.Drawing.Size(80, 20)
        Me.btnImport.Text = "Import File"
        '
        'cbDeleteAfterImport
        '
        Me.cbDeleteAfterImport.Location = New System.Drawing.Point(8, 44)
        Me.cbDeleteAfterImport.Size = New System.Drawing.Size(132, 20)
        Me.cbDeleteAfterImport.Text = "Delete after import"
        '
        'cbDeleteOther
        '
        Me.cbDeleteOther.Location = New System.Drawing.Point(8, 64)
        Me.cbDeleteOther.Size = New System.Drawing.Size(132, 20)
        Me.cbDeleteOther.Text = "Delete other dicts"
        '
        'frmImportDict
        '
        Me.BackColor = System.Drawing.Color.LavenderBlush
        Me.Controls.Add(Me.cbDeleteOther)
        Me.Controls.Add(Me.cbDeleteAfterImport)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.cmbTranslation)
        Me.Controls.Add(Me.lblTranslation)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.pBar)
        Me.Menu = Me.menuMain
        Me.MinimizeBox = False
        Me.Text = "Import CEDICT"

    End Sub

End Class
