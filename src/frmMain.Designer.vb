Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuCanjieEnglish As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnglishPinyin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPinyinEnglish As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTranslation As System.Windows.Forms.MenuItem
    Friend WithEvents sipObj As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuClear As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents editMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents txtLookup As System.Windows.Forms.TextBox
    Friend WithEvents menuMain As System.Windows.Forms.MainMenu
    Friend WithEvents colWord As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLookup As System.Windows.Forms.Label
    Friend WithEvents lstFound As System.Windows.Forms.ListView
    Friend WithEvents tmrSleep As System.Windows.Forms.Timer
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditClear As System.Windows.Forms.MenuItem

    Private Sub InitializeComponent()
        Me.menuMain = New System.Windows.Forms.MainMenu()
        Me.mnuClear = New System.Windows.Forms.MenuItem()
        Me.mnuTranslation = New System.Windows.Forms.MenuItem()
        Me.mnuPinyinEnglish = New System.Windows.Forms.MenuItem()
        Me.mnuCanjieEnglish = New System.Windows.Forms.MenuItem()
        Me.mnuEnglishPinyin = New System.Windows.Forms.MenuItem()
        Me.mnuOptions = New System.Windows.Forms.MenuItem()
        Me.mnuSettings = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.lblLookup = New System.Windows.Forms.Label()
        Me.txtLookup = New System.Windows.Forms.TextBox()
        Me.editMenu = New System.Windows.Forms.ContextMenu()
        Me.mnuEditCut = New System.Windows.Forms.MenuItem()
        Me.mnuEditCopy = New System.Windows.Forms.MenuItem()
        Me.mnuEditPaste = New System.Windows.Forms.MenuItem()
        Me.mnuEditClear = New System.Windows.Forms.MenuItem()
        Me.sipObj = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.tmrSleep = New System.Windows.Forms.Timer()
        Me.lstFound = New System.Windows.Forms.ListView()
        Me.colWord = New System.Windows.Forms.ColumnHeader()
        Me.menuMain.MenuItems.Add(Me.mnuClear)
        Me.menuMain.MenuItems.Add(Me.mnuTranslation)
        Me.menuMain.MenuItems.Add(Me.mnuOptions)
        '
        'mnuClear
        '
        Me.mnuClear.Text = "Clear"
        '
        'mnuTranslation
        '
        Me.mnuTranslation.MenuItems.Add(Me.mnuPinyinEnglish)
        Me.mnuTranslation.MenuItems.Add(Me.mnuCanjieEnglish)
        Me.mnuTranslation.MenuItems.Add(Me.mnuEnglishPinyin)
        Me.mnuTranslation.Text = "Trans"
        '
        'mnuPinyinEnglish
        '
        Me.mnuPinyinEnglish.Text = "Pinyin - English"
        '
        'mnuCanjieEnglish
        '
        Me.mnuCanjieEnglish.Text = "Hanzi - English"
        '
        'mnuEnglishPinyin
        '
        Me.mnuEnglishPinyin.Text = "English - Chinese"
        '
        'mnuOptions
        '
        Me.mnuOptions.MenuItems.Add(Me.mnuSettings)
        Me.mnuOptions.MenuItems.Add(Me.mnuAbout)
        Me.mnuOptions.Text = "Options"
        '
        'mnuSettings
        '
        Me.mnuSettings.Text = "Settings"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'lblLookup
        '
        Me.lblLookup.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.lblLookup.Location = New System.Drawing.Point(8, 4)
        Me.lblLookup.Size = New System.Drawing.Size(72, 20)
        Me.lblLookup.Text = "Look up:"
        '
        'txtLookup
        '
        Me.txtLookup.ContextMenu = Me.editMenu
        Me.txtLookup.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.txtLookup.Location = New System.Drawing.Point(80, 4)
        Me.txtLookup.Size = New System.Drawing.Size(152, 27)
        Me.txtLookup.Text = ""
        '
        'editMenu
        '
        Me.editMenu.MenuItems.Add(Me.mnuEditCut)
        Me.editMenu.MenuItems.Add(Me.mnuEditCopy)
        Me.editMenu.MenuItems.Add(Me.mnuEditPaste)
        Me.editMenu.MenuItems.Add(Me.mnuEditClear)
        '
        'mnuEditCut
        '
        Me.mnuEditCut.Text = "Cu&t"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Text = "&Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Text = "&Paste"
        '
        'mnuEditClear
        '
        Me.mnuEditClear.Text = "C&lear"
        '
        'tmrSleep
        '
        Me.tmrSleep.Enabled = True
        Me.tmrSleep.Interval = 500
        '
        'lstFound
        '
        Me.lstFound.Columns.Add(Me.colWord)
        Me.lstFound.FullRowSelect = True
        Me.lstFound.MultiSelect = False
        Me.lstFound.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstFound.Location = New System.Drawing.Point(4, 36)
        Me.lstFound.Size = New System.Drawing.Size(232, 228)
        Me.lstFound.View = System.Windows.Forms.View.Details
        '
        'colWord
        '
        Me.colWord.Text = "ColumnHeader"
        Me.colWord.Width = 60
        '
        'frmMain
        '
        Me.BackColor = System.Drawing.Color.Cornsilk
        Me.Controls.Add(Me.lstFound)
        Me.Controls.Add(Me.txtLookup)
        Me.Controls.Add(Me.lblLookup)
        Me.Menu = Me.menuMain
        Me.MinimizeBox = False
        Me.Text = "Selrazo CH-EN Dictionary"

    End Sub

#End Region
End Class
