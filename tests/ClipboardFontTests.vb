''' <summary>The Edit menu, Copy in the translation window, and the font settings (jobs 5, 6, 9).</summary>
Public Class ClipboardFontTests
    Inherits ProgramFixture

    <Test>
    Public Sub EditMenuCopiesCutsAndPastesTheLookupText()
        Dim frm As frmMain = StartMain()
        ' Raising OnPopup by reflection runs the Edit menu's popup handler as a tap would. Reset
        ' has already emptied the clipboard and the lookup box is empty, so Paste and Clear are
        ' both expected to be off and the clipboard to hold no text.
        Raise(frm.editMenu, "OnPopup", EventArgs.Empty)
        Assert.That(frm.mnuEditPaste.Enabled Or frm.mnuEditClear.Enabled, [Is].False)
        Assert.That(clsClipboard.GetClipboardText(), [Is].Null)

        frm.txtLookup.Text = "zhong"
        frm.mnuEditCopy.PerformClick()
        ' The box is overwritten before Paste, so "zhong" can only come back from the clipboard.
        frm.txtLookup.Text = "x"
        frm.mnuEditPaste.PerformClick()
        Assert.That(frm.txtLookup.Text, [Is].EqualTo("zhong"))

        frm.txtLookup.Text = "shui"
        frm.mnuEditCut.PerformClick()
        ' The popup is raised again so the menu states are worked out anew. After Cut the box is
        ' empty, so Clear is expected off, and the clipboard holds "shui", so Paste is expected
        ' on.
        Raise(frm.editMenu, "OnPopup", EventArgs.Empty)
        Assert.That(frm.txtLookup.Text, [Is].Empty)
        Assert.That(frm.mnuEditPaste.Enabled And Not frm.mnuEditClear.Enabled, [Is].True)
        Assert.That(clsClipboard.GetClipboardText(), [Is].EqualTo("shui"))
    End Sub

    <Test>
    Public Sub CopyInTheTranslationWindowCopiesTheSelection()
        Import("CHPINYIN", Sample)
        CloseDict()
        Dim frm As frmMain = StartMain()
        frm.txtLookup.Text = "hao3"

        ' Enter opens the translation window modally. Press's timer hands it to the callback,
        ' which clicks Copy before the timer closes the window.
        Press(Sub() Raise(frm.txtLookup, "OnKeyPress", New KeyPressEventArgs(ChrW(13))),
              Sub(dlg) CType(dlg, frmTranslated).mnuCopy.PerformClick())
        ' Pasting into the lookup box is how the test reads back what the translation window
        ' copied.
        frm.mnuEditPaste.PerformClick()

        Assert.That(frm.txtLookup.Text, [Is].EqualTo("1. 好" & vbCrLf & "good; well" & vbCrLf & vbCrLf & "2. 好" & vbCrLf & "(after a verb) properly" & vbCrLf & vbCrLf))
    End Sub

    <Test>
    Public Sub ChosenFontsAreSavedAndAppliedAgainAfterARestart()
        Dim frm As frmMain = StartMain()
        Dim alFonts As New List(Of String)

        Press(Sub() frm.mnuSettings.PerformClick(),
              Sub(dlg)
                  Dim opt As frmOptions = CType(dlg, frmOptions)
                  For Each s As String In opt.cmbFontName.Items
                      alFonts.Add(s)
                  Next
                  opt.cmbFontName.SelectedItem = "WenQuanYi Zen Hei"
                  opt.nudFontSize.Value = 14
              End Sub)
        ' The name is read from the lookup box and the size from the list, so both controls must
        ' get the new font.
        Assert.That(frm.txtLookup.Font.Name & frm.lstFound.Font.Size, [Is].EqualTo("WenQuanYi Zen Hei14"))
        frm.Close()
        ' Clearing the in-memory options makes the restarted window take its font from config.xml.
        htOptions.Clear()
        frm = StartMain()

        Assert.That(alFonts, [Is].Ordered.And.Contains("WenQuanYi Zen Hei").And.Not.Contains("Tahoma"))
        Assert.That(File.ReadAllText(sWorkDirectory & "\config.xml"), [Does].Contain("<option name=""FONT_NAME"" value=""WenQuanYi Zen Hei"" />"))
        Assert.That(frm.txtLookup.Font.Name & frm.txtLookup.Font.Size, [Is].EqualTo("WenQuanYi Zen Hei14"))
    End Sub

    <Test>
    Public Sub FontsAreTahomaAloneWithoutFontList()
        ' With the temp folder as the app directory there is no font list beside the program, so
        ' the enumeration falls back to a single name.
        sAppDirectory = Path.GetTempPath()

        Assert.That(clsFonts.EnumerateAvlFonts(), [Is].EqualTo(New String() {"Tahoma"}))
    End Sub
End Class
