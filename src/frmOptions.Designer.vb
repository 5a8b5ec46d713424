Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblMaxRows As System.Windows.Forms.Label
    Friend WithEvents lblImport As System.Windows.Forms.Label
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents nudMaxRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbFontName As System.Windows.Forms.ComboBox
    Friend WithEvents nudFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFontEN As System.Windows.Forms.Label
    Friend WithEvents lblFontCH As System.Windows.Forms.Label
    Friend WithEvents nudFontSizeCJ As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbFontNameCJ As System.Windows.Forms.ComboBox
    Friend WithEvents menuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuLoadDict As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.menuMain = New System.Windows.Forms.MainMenu
        Me.mnuLoadDict = New System.Windows.Forms.MenuItem
        Me.lblMaxRows = New System.Windows.Forms.Label
        Me.lblFontEN = New System.Windows.Forms.Label
        Me.cmbFontName = New System.Windows.Forms.ComboBox
        Me.lblImport = New System.Windows.Forms.Label
        Me.btnImport = New System.Windows.Forms.Button
        Me.nudMaxRows = New System.Windows.Forms.NumericUpDown
        Me.lblFontCH = New System.Windows.Forms.Label
        Me.nudFontSize = New System.Windows.Forms.NumericUpDown
        Me.nudFontSizeCJ = New System.Windows.Forms.NumericUpDown
        Me.cmbFontNameCJ = New System.Windows.Forms.ComboBox
        '
        'menuMain
        '
        Me.menuMain.MenuItems.Add(Me.mnuLoadDict)
        '
        'mnuLoadDict
        '
        Me.mnuLoadDict.Text = "Import"
        '
        'lblMaxRows
        '
        Me.lblMaxRows.Location = New System.Drawing.Point(4, 4)
        Me.lblMaxRows.Size = New System.Drawing.Size(64, 20)
        Me.lblMaxRows.Text = "Max Rows:"
        '
        'lblFontEN
        '
        Me.lblFontEN.Location = New System.Drawing.Point(4, 44)
        Me.lblFontEN.Size = New System.Drawing.Size(64, 20)
        Me.lblFontEN.Text = "Font EN:"
        '
        'cmbFontName
        '
        Me.cmbFontName.Location = New System.Drawing.Point(64, 44)
        Me.cmbFontName.Size = New System.Drawing.Size(116, 21)
        '
        'lblImport
        '
        Me.lblImport.Location = New System.Drawing.Point(4, 120)
        Me.lblImport.Size = New System.Drawing.Size(80, 32)
        Me.lblImport.Text = "Create dictionary:"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(88, 120)
        Me.btnImport.Size = New System.Drawing.Size(144, 20)
        Me.btnImport.Text = "Import from CEDICT"
        '
        'nudMaxRows
        '
        Me.nudMaxRows.Location = New System.Drawing.Point(64, 4)
        Me.nudMaxRows.Maximum = New Decimal(New Integer() {150, 0, 0, 0})
        Me.nudMaxRows.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudMaxRows.Size = New System.Drawing.Size(64, 20)
        Me.nudMaxRows.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblFontCH
        '
        Me.lblFontCH.Location = New System.Drawing.Point(4, 80)
        Me.lblFontCH.Size = New System.Drawing.Size(64, 20)
        Me.lblFontCH.Text = "Font CH:"
        '
        'nudFontSize
        '
        Me.nudFontSize.Location = New System.Drawing.Point(184, 44)
        Me.nudFontSize.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.nudFontSize.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudFontSize.Size = New System.Drawing.Size(52, 20)
        Me.nudFontSize.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudFontSizeCJ
        '
        Me.nudFontSizeCJ.Location = New System.Drawing.Point(184, 80)
        Me.nudFontSizeCJ.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.nudFontSizeCJ.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudFontSizeCJ.Size = New System.Drawing.Size(52, 20)
        Me.nudFontSizeCJ.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'cmbFontNameCJ
        '
        Me.cmbFontNameCJ.Location = New System.Drawing.Point(64, 80)
        Me.cmbFontNameCJ.Size = New System.Drawing.Size(116, 21)
        '
        'frmOptions
        '
        Me.BackColor = System.Drawing.Color.LightCyan
        Me.Controls.Add(Me.nudFontSizeCJ)
        Me.Controls.Add(Me.cmbFontNameCJ)
        Me.Controls.Add(Me.nudFontSize)
        Me.Controls.Add(Me.lblFontCH)
        Me.Controls.Add(Me.nudMaxRows)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lblImport)
        Me.Controls.Add(Me.cmbFontName)
        Me.Controls.Add(Me.lblFontEN)
        Me.Controls.Add(Me.lblMaxRows)
        Me.Menu = Me.menuMain
        Me.MinimizeBox = False
        Me.Text = "Settings"

    End Sub

End Class
