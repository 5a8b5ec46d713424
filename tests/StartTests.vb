''' <summary>Start, config, About, and the licence and trial check (jobs 1, 10, 11, 12).</summary>
Public Class StartTests
    Inherits ProgramFixture

    <Test>
    Public Sub StartListsTheWordsOfTheDocumentsDictionary()
        Assert.That(Import("CHPINYIN", Sample), [Is].True)
        CloseDict()
        ' Closing the dictionary and clearing the options make the window start as from a cold
        ' launch, reading the config and opening the dictionary by itself.
        htOptions.Clear()

        Dim frm As frmMain = StartMain()

        ' The documents folder was just created, so no trial warning or other message box is
        ' expected.
        Assert.That(Messages, [Is].Empty)
        Assert.That(frm.Text, [Is].EqualTo("Selrazo CH-EN Dictionary"))
        Assert.That(ListedWords(frm), [Is].EqualTo(New String() {"hao3", "hao4", "ni3 hao3", "pao3", "shui3", "xue2 sheng5", "zhong1 guo2", "zhong1 wen2"}))
        Assert.That(frm.lstFound.SelectedItems(0).Text, [Is].EqualTo("hao3"))
    End Sub

    <Test>
    Public Sub StartCreatesAnEmptyPairWhenTheDictionaryIsMissing()
        Dim frm As frmMain = StartMain()

        Assert.That(Messages, [Is].Empty)
        ' A missing dictionary is not an error: an empty .dict and .tran pair is created for the
        ' current translation, and only its menu item is enabled.
        Assert.That(File.Exists(DocDir & "\CHPINYIN.dict") And File.Exists(DocDir & "\CHPINYIN.tran"), [Is].True)
        Assert.That(frm.lstFound.Items.Count, [Is].EqualTo(0))
        Assert.That(frm.mnuPinyinEnglish.Enabled And frm.mnuPinyinEnglish.Checked, [Is].True)
        Assert.That(frm.mnuCanjieEnglish.Enabled Or frm.mnuEnglishPinyin.Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub StartPrefersDictionariesInTheExeFolder()
        Assert.That(Import("ENCHINES", Sample), [Is].True)
        CloseDict()
        ' The imported pair is moved next to the program's assembly. On start, sDictDirectory is
        ' expected to switch to that folder and the English dictionary to be listed from there.
        Dim sExeDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        Try
            For Each sExt As String In New String() {".dict", ".tran"}
                File.Move(DocDir & "\ENCHINES" & sExt, Path.Combine(sExeDir, "ENCHINES" & sExt))
            Next

            Dim frm As frmMain = StartMain()

            Assert.That(sDictDirectory, [Is].EqualTo(sExeDir))
            Assert.That(ListedWords(frm)(0), [Is].EqualTo("be fond of"))
            frm.Close()
        Finally
            ' The dictionary is closed before its files are deleted, so that no other test finds a
            ' dictionary in the program's folder.
            CloseDict()
            For Each sFile As String In Directory.GetFiles(sExeDir, "ENCHINES.*")
                File.Delete(sFile)
            Next
        End Try
    End Sub

    <Test>
    Public Sub SettingsAreSavedToConfigAndLoadedBack()
        Dim frm As frmMain = StartMain()
        Press(Sub() frm.mnuSettings.PerformClick(), Sub(dlg) CType(dlg, frmOptions).nudMaxRows.Value = 35)
        ' A value with &, quotes and angle brackets checks that config.xml escapes and restores
        ' XML characters on the way out and back in.
        SetOption("FONT_NAME", "A & ""B"" <C>")
        frm.Close()

        Assert.That(Messages, [Is].EqualTo(New String() {"Settings"}))
        ' Closing the window is what writes the config. The options are cleared so that every
        ' value here must come back from the file.
        htOptions.Clear()
        LoadConfig()
        Assert.That(GetOption("MAX_ROWS"), [Is].EqualTo("35"))
        Assert.That(GetOption("FONT_NAME"), [Is].EqualTo("A & ""B"" <C>"))
        Assert.That(GetOption("CUR_TRANS"), [Is].EqualTo("CHPINYIN"))
    End Sub

    <Test>
    Public Sub AboutShowsTheDictionariesAndTheWordCount()
        Import("CHCANJIE", Sample)
        Import("CHPINYIN", Sample)
        CloseDict()
        Dim frm As frmMain = StartMain()
        Dim sDicts As New List(Of String)
        Dim sWords As String = "", sTrial As String = "", iPicture As Integer = 0

        Press(Sub() frm.mnuAbout.PerformClick(),
              Sub(dlg)
                  Dim abt As frmAbout = CType(dlg, frmAbout)
                  For Each s As String In abt.lstDicts.Items
                      sDicts.Add(s)
                  Next
                  sWords = abt.lblNumWords.Text
                  sTrial = abt.lblTrialVer.Text
                  iPicture = abt.PictureBox1.Image.Width
              End Sub)

        ' About is expected to list both imported dictionaries by display name, and to count the
        ' words of the open CHPINYIN dictionary, 8, with the full 30-day trial left.
        Assert.That(sDicts, [Is].EqualTo(New String() {"Hanzi - English", "Pinyin - English"}))
        Assert.That(sWords, [Is].EqualTo("Words in dictionary: 8"))
        Assert.That(sTrial, Does.EndWith("30 days left"))
        Assert.That(iPicture, [Is].EqualTo(32))
    End Sub

    <Test>
    Public Sub RegisterInAboutIsRefusedAndClosesAbout()
        Dim frm As frmMain = StartMain()
        Dim bAboutClosed As Boolean = False

        Press(Sub() frm.mnuAbout.PerformClick(),
              Sub(dlg)
                  Dim abt As frmAbout = CType(dlg, frmAbout)
                  ' In RegistrationForm the controls are added as label, key box, OK and Cancel,
                  ' so Controls(1) is the key box. Registration.Check always returns False, so the
                  ' key is refused and none is saved.
                  Press(Sub() abt.btnRegister.PerformClick(), Sub(reg) reg.Controls(1).Text = "ABCD-1234-EFGH")
                  ' About is expected to close itself once registration has been tried.
                  bAboutClosed = Not abt.Visible
              End Sub)

        Assert.That(Messages, [Is].EqualTo(New String() {"About...", "Registration"}))
        Assert.That(bAboutClosed, [Is].True)
        Assert.That(GetOption(sRegKeyName), [Is].Empty)
    End Sub

    <Test>
    Public Sub TrialWarnsOfTheDaysLeft()
        ' The trial is counted from the documents folder's last write time: 25 days back leaves 5
        ' of 30, which triggers the warning.
        Directory.SetLastWriteTime(DocDir, Date.Today.AddDays(-25))

        Dim frm As frmMain = StartMain()

        Assert.That(Messages, [Is].EqualTo(New String() {"You're using trial version" & vbCrLf & "5 days left. Please register!"}))
        Assert.That(frm.Visible, [Is].True)
    End Sub

    <Test>
    Public Sub TrialPastThirtyDaysEndsTheProgramWhenRegistrationIsRefused()
        ' At 40 days the trial has expired. The registration dialog comes first, Check refuses,
        ' and then the error box is shown and the program exits, leaving no form open.
        Directory.SetLastWriteTime(DocDir, Date.Today.AddDays(-40))

        Try
            StartMain()
        Catch ex As NullReferenceException
            ' Mono's Show goes on with the form that Application.Exit has already closed.
        End Try

        Assert.That(Messages, [Is].EqualTo(New String() {"Registration", "Error initializing dictionary: Sorry, trial period has expired!"}))
        Assert.That(Application.OpenForms.Count, [Is].EqualTo(0))
    End Sub
End Class
