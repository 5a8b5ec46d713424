Imports Microsoft.WindowsCE.Forms

Public Class frmTranslated

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmTranslated_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Every translation except CHCANJIE shows Hanzi in its translations, so it takes the CJ
        ' font.
        Dim bCjFont As Boolean = sDictTranslation <> "CHCANJIE"

        Dim f As Font = GetChosenFont(bCjFont)
        With txtTranslated
            .Font = f
            .Focus()
        End With
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        Dim sSelected As String = ""
        With txtTranslated
            ' With nothing selected the clipboard is left unchanged.
            If .SelectionLength = 0 Then Exit Sub
            sSelected = .SelectedText
        End With
        clsClipboard.SetClipboardText(sSelected)
    End Sub
End Class
