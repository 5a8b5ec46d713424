' Shows an options dialog that fills its controls from stored options on Load, and writes them
' back and saves the configuration on Closing. The byte array given to the constructor is handed
' unchanged to each dictionary import dialog opened from the menu or the button.
Imports Microsoft.WindowsCE.Forms

Public Class frmOptions

    Public Sub New(ByRef rpn() As Byte)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Kept only to pass on to frmImportDict; this form never reads it.
        Me.btRpn = rpn

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private btRpn() As Byte = Nothing

    Private Sub mnuLoadDict_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLoadDict.Click
        Dim frm As New frmImportDict(btRpn)
        frm.ShowDialog()
    End Sub

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' load options
        nudMaxRows.Value = GetOption("MAX_ROWS", "20")
        ' add fonts to combo boxes
        Dim li As ArrayList = clsFonts.EnumerateAvlFonts
        Dim font As String
        ' Both combo boxes get the same list, so both fonts are chosen from one set of available
        ' fonts.
        For Each font In li
            cmbFontName.Items.Add(font)
            cmbFontNameCJ.Items.Add(font)
        Next
        ' select fonts
        cmbFontName.SelectedItem = GetOption("FONT_NAME", "Tahoma")
        nudFontSize.Value = GetOption("FONT_SIZE", "12")
        cmbFontNameCJ.SelectedItem = GetOption("FONT_NAME_CJ", "Tahoma")
        nudFontSizeCJ.Value = GetOption("FONT_SIZE_CJ", "12")
    End Sub

    ' Closing Form - save options
    Private Sub frmOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SetOption("MAX_ROWS", nudMaxRows.Value)
        Dim font As String = cmbFontName.SelectedItem
        ' Len of Nothing is 0, so having no selection also falls back to the same default that
        ' Load uses.
        If Len(font) = 0 Then font = "Tahoma"
        SetOption("FONT_NAME", font)
        SetOption("FONT_SIZE", nudFontSize.Value)
        Dim fontCJ As String = cmbFontNameCJ.SelectedItem
        If Len(fontCJ) = 0 Then fontCJ = "Tahoma"
        SetOption("FONT_NAME_CJ", fontCJ)
        SetOption("FONT_SIZE_CJ", nudFontSizeCJ.Value)
        ' Runs after every SetOption call, so the saved configuration holds the values just set.
        SaveConfig()
    End Sub

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim frm As New frmImportDict(btRpn)
        frm.ShowDialog()
    End Sub

End Class
