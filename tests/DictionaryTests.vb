''' <summary>Import, look up, translations, clear and switching translation (jobs 2, 3, 4, 7, 8).</summary>
Public Class DictionaryTests
    Inherits ProgramFixture

    ''' <summary>
    ''' Each entry becomes "word=translations", with translations joined by "#" and line breaks
    ''' turned into "/", so a whole result compares as one string. For example, "1. 好/good; well//2.
    ''' ..." has "//" where a blank line separates the numbered translations.
    ''' </summary>
    Private Function Listed(ByVal sWord As String) As List(Of String)
        Dim al As New List(Of String)
        For Each dw As clsDictWord In LookupWord(sWord)
            al.Add(dw.sWord & "=" & String.Join("#", dw.alTrans.ToArray()).Replace(vbCrLf, "/"))
        Next
        Return al
    End Function

    ''' <summary>Opens the file preset in the file dialog, once the dialog has listed its folder.</summary>
    Private Sub ChooseFile(ByVal dlgOpen As Form)
        Wait(500)
        ' Press keeps the timer running, so a message box raised by accepting the file is recorded
        ' in Messages instead of blocking the test.
        Press(Sub() dlgOpen.AcceptButton.PerformClick())
    End Sub

    ''' <summary>Settings, Import from CEDICT, with both delete options checked.</summary>
    <Test>
    Public Sub ImportFromSettingsCreatesTheChosenDictionary()
        ' A Hanzi dictionary is made first so that "delete other" has a file to remove; afterwards
        ' only ENCHINES may remain.
        Import("CHCANJIE", Sample)
        CloseDict()
        Dim frm As frmMain = StartMain()
        Dim sFile As String = WriteCedict(Sample)
        Dim bClosedByImport As Boolean = False

        Press(Sub() frm.mnuSettings.PerformClick(),
              Sub(opt) Press(Sub() CType(opt, frmOptions).btnImport.PerformClick(),
                             Sub(dlg)
                                 Dim imp As frmImportDict = CType(dlg, frmImportDict)
                                 imp.cmbTranslation.SelectedItem = "English - Chinese"
                                 imp.cbDeleteAfterImport.Checked = True
                                 imp.cbDeleteOther.Checked = True
                                 imp.dlgChooseFile.FileName = sFile
                                 Press(Sub() imp.btnImport.PerformClick(), AddressOf ChooseFile)
                                 ' The harness closes any dialog that is still visible once the
                                 ' callback returns, so Visible must be read here to tell whether
                                 ' the import closed its own form.
                                 bClosedByImport = Not imp.Visible
                             End Sub))

        ' Messages holds window titles in the order they opened. Having no message box after the
        ' file dialog means the import succeeded.
        Assert.That(Messages, [Is].EqualTo(New String() {"Settings", "Import CEDICT", "Open"}))
        Assert.That(bClosedByImport, [Is].True)
        Assert.That(File.Exists(sFile), [Is].False)
        Assert.That(GetAvlDictFiles(), [Is].EqualTo(New String() {"ENCHINES"}))
        Assert.That(GetOption("CUR_TRANS"), [Is].EqualTo("ENCHINES"))
        ' The main window is expected to have switched to English - Chinese, whose first key in
        ' order is "be fond of".
        Assert.That(ListedWords(frm)(0), [Is].EqualTo("be fond of"))
    End Sub

    <Test>
    Public Sub AFailedImportShowsItsMessageAndLeavesTheFormOpen()
        ' The import form is opened by itself, without the main window, so only its own windows
        ' show up in Messages.
        Dim imp As New frmImportDict(New Byte(55) {})
        Dim bStillOpen As Boolean = False

        Press(Sub() imp.ShowDialog(),
              Sub(dlg)
                  imp.cmbTranslation.SelectedItem = "English - Chinese"
                  imp.dlgChooseFile.FileName = WriteCedict("# CEDICT" & vbLf & "好 好 hao3 /good/")
                  Press(Sub() imp.btnImport.PerformClick(), AddressOf ChooseFile)
                  bStillOpen = imp.Visible
              End Sub)

        Assert.That(bStillOpen, [Is].True)
        ' The error box comes after the file dialog. A failed import must leave the current
        ' translation, its option and the open dictionary file as they were, all CHPINYIN from
        ' Reset.
        Assert.That(Messages, [Is].EqualTo(New String() {"Import CEDICT", "Open", "Error loading dictionary: Invalid CEDICT line 2 - Missing '['"}))
        Assert.That(sDictTranslation, [Is].EqualTo("CHPINYIN"))
        Assert.That(GetOption("CUR_TRANS"), [Is].EqualTo("CHPINYIN"))
        Assert.That(fileDict.Name, [Does].EndWith("CHPINYIN.dict"))
    End Sub

    <TestCase("", "The file is empty")>
    <TestCase("CEDICT" & vbLf & "好 好 [hao3] /good/", "This file is not in CEDICT format")>
    <TestCase("# CEDICT" & vbLf & vbLf & "好 好 [hao3 /good/", "Invalid CEDICT line 3 - Missing ']'")>
    <TestCase("# CEDICT" & vbLf & "好[hao3] /good/", "Invalid CEDICT line 2 - Missing one of traditional/simplified Hanzi")>
    <TestCase("# CEDICT" & vbLf & "好  [hao3] /good/", "Invalid CEDICT line 2 - Missing Hanzi")>
    <TestCase("# CEDICT" & vbLf & "好 好 [ ] /good/", "Invalid CEDICT line 2 - Missing Pinyin")>
    <TestCase("# CEDICT" & vbLf & "好 好 [hao3]", "Invalid CEDICT line 2 - Missing english translation")>
    <TestCase("# CEDICT" & vbLf & "綠 绿 [lü4] /green/", "Word 'lü4' is larger than buffer")>
    Public Sub ImportRejectsABadFile(ByVal sText As String, ByVal sError As String)
        ' Each bad file must make the import return False and show exactly one message box.
        Assert.That(Import("CHPINYIN", sText), [Is].False)
        Assert.That(Messages, [Is].EqualTo(New String() {"Error loading dictionary: " & sError}))
    End Sub

    <Test>
    Public Sub ImportRejectsAFileThatIsNotUtf8()
        Dim sFile As String = WriteCedict("")
        ' WriteCedict only supplies the path. The file is then rewritten as UTF-16, which the
        ' importer must detect and refuse.
        File.WriteAllText(sFile, Sample, Text.Encoding.Unicode)

        Assert.That(Answering(Function() CreateDictFile(sFile, Nothing, New Label)), [Is].False)
        Assert.That(Messages, [Is].EqualTo(New String() {"Error loading dictionary: The file encoding is not UTF-8"}))
    End Sub

    <Test>
    Public Sub PinyinDictionaryMergesRepeatedLinesAndSplitsGlosses()
        ' The extra line adds a second hao4 entry with different Hanzi, so it must join the
        ' existing hao4 key as translation 2.
        Import("CHPINYIN", Sample & vbLf & "號 号 [hao4] /number/")

        Dim al As List(Of String) = Listed("")

        ' The glosses "good" and "well" from one line are joined with "; ", and the repeated hao3
        ' line becomes translation 2 under the same key.
        Assert.That(al(0), [Is].EqualTo("hao3=1. 好/good; well//2. 好/(after a verb) properly/"))
        Assert.That(al(1), [Is].EqualTo("hao4=1. 好/to be fond of//2. 号/number/"))
        ' A gloss that already contains "; " is expected to come out with two spaces after the
        ' semicolon.
        Assert.That(al(2), [Is].EqualTo("ni3 hao3=1. 你好/hello;  hi/"))
        ' Nine data lines plus the extra one reduce to eight Pinyin keys once the repeats are
        ' merged.
        Assert.That(al.Count, [Is].EqualTo(8))
    End Sub

    <Test>
    Public Sub HanziDictionaryKeysTheSimplifiedHanzi()
        Import("CHCANJIE", Sample)

        Dim al As List(Of String) = Listed("")

        ' The key is the simplified column, so 好 collects all three hao lines, numbered across
        ' both readings, and 學生 is listed as 学生.
        Assert.That(al, [Has].Member("好=1. hao3/good; well//2. hao3/(after a verb) properly//3. hao4/to be fond of/"))
        Assert.That(al, [Has].Member("学生=1. xue2 sheng5/a student/"))
        ' Seven keys: 好, 你好, 跑, 水, 学生, 中国 and 中文.
        Assert.That(al.Count, [Is].EqualTo(7))
    End Sub

    <Test>
    Public Sub EnglishDictionaryKeysEachGlossCut()
        Import("ENCHINES", Sample)

        Dim alWords As New List(Of String)
        For Each s As String In Listed("")
            alWords.Add(s.Substring(0, s.IndexOf("="c)))
        Next

        ' Glosses are cut down and lower-cased into keys. "to be fond of" becomes "be fond of",
        ' "(after a verb) properly" becomes "properly", "to run (fast), quickly" becomes "run",
        ' and "hello; hi" gives two keys. The keys are expected in sorted order.
        Assert.That(alWords, [Is].EqualTo(New String() {"be fond of", "china", "chinese language", "good", "hello", "hi", "properly", "run", "student", "water", "well"}))
        ' An English entry's translation gives the Hanzi and then the Pinyin.
        Assert.That(Listed("run")(0), [Is].EqualTo("run=1. 跑/pao3/"))
        ' A prefix that stops in the middle of a word still lands on the word it begins.
        Assert.That(Listed("chinese l")(0), [Does].StartWith("chinese language="))
    End Sub

    ''' <summary>
    ''' The list starts at the first key that is not before the typed text. "a" sorts before "hao3",
    ''' "q" falls between "pao3" and "shui3", and "y" between "xue2 sheng5" and "zhong1 guo2". A
    ''' trailing space still finds "shui3", and "zz", past every key, is expected to give the last
    ''' key.
    ''' </summary>
    <TestCase("a", "hao3")>
    <TestCase("hao4", "hao4")>
    <TestCase("ni3 hao3", "ni3 hao3")>
    <TestCase("q", "shui3")>
    <TestCase("shui3", "shui3")>
    <TestCase("shui3 ", "shui3")>
    <TestCase("y", "zhong1 guo2")>
    <TestCase("zz", "zhong1 wen2")>
    Public Sub LookupListsFromTheWordsPlace(ByVal sWord As String, ByVal sFirst As String)
        Import("CHPINYIN", Sample)

        Assert.That(LookupWord(sWord)(0).sWord, [Is].EqualTo(sFirst))
    End Sub

    <Test>
    Public Sub TypingSelectsTheFirstWordThatStartsWithTheText()
        Import("CHPINYIN", Sample)
        ' With three rows the list after "sh" is exactly three words long, which the later
        ' assertion depends on.
        SetOption("MAX_ROWS", "3")
        CloseDict()
        Dim frm As frmMain = StartMain()

        frm.txtLookup.Focus()
        frm.txtLookup.Text = "ni"
        ' The lookup follows typing through the program's timers, so messages are pumped for 1.5
        ' seconds before the list is read.
        Wait(1500)
        Assert.That(frm.lstFound.SelectedItems(0).Text, [Is].EqualTo("ni3 hao3"))

        frm.txtLookup.Text = "sh"
        Wait(1500)
        Assert.That(ListedWords(frm), [Is].EqualTo(New String() {"shui3", "xue2 sheng5", "zhong1 guo2"}))
        ' The row that matches the typed text must be the only one selected.
        Assert.That(frm.lstFound.SelectedItems.Count, [Is].EqualTo(1))
        Assert.That(frm.lstFound.SelectedItems(0).Text, [Is].EqualTo("shui3"))
    End Sub

    <Test>
    Public Sub EnterAndATapShowTheNumberedTranslations()
        Import("CHPINYIN", Sample)
        CloseDict()
        Dim frm As frmMain = StartMain()
        Dim alShown As New List(Of String)
        Dim showText As Action(Of Form) = Sub(dlg) alShown.Add(CType(dlg, frmTranslated).txtTranslated.Text)

        frm.txtLookup.Text = "xu"
        Wait(1500)
        ' Enter shows the translation of the selected word, which after "xu" is "xue2 sheng5".
        Press(Sub() Raise(frm.txtLookup, "OnKeyPress", New KeyPressEventArgs(ChrW(13))), showText)
        frm.lstFound.Items(0).Selected = True
        frm.lstFound.Focus()
        ' Activating row 0 is expected to show hao3's translations and to put that word into the
        ' lookup box.
        Press(Sub() Raise(frm.lstFound, "OnItemActivate", EventArgs.Empty), showText)

        Assert.That(alShown, [Is].EqualTo(New String() {"1. 学生" & vbCrLf & "a student" & vbCrLf & vbCrLf,
                                                       "1. 好" & vbCrLf & "good; well" & vbCrLf & vbCrLf & "2. 好" & vbCrLf & "(after a verb) properly" & vbCrLf & vbCrLf}))
        Assert.That(frm.txtLookup.Text, [Is].EqualTo("hao3"))
    End Sub

    <Test>
    Public Sub ClearEmptiesTheBoxAndListsFromTheFirstWord()
        Import("CHPINYIN", Sample)
        SetOption("MAX_ROWS", "3")
        CloseDict()
        Dim frm As frmMain = StartMain()
        frm.txtLookup.Text = "zh"
        Wait(1500)

        ' Clear is expected to empty the box, list the words again from the first key and select
        ' that key.
        frm.mnuClear.PerformClick()

        Assert.That(frm.txtLookup.Text, [Is].Empty)
        Assert.That(ListedWords(frm), [Is].EqualTo(New String() {"hao3", "hao4", "ni3 hao3"}))
        Assert.That(frm.lstFound.SelectedItems(0).Text, [Is].EqualTo("hao3"))
    End Sub

    <Test>
    Public Sub SwitchingTranslationReopensTheChosenDictionary()
        ' Only the English and Pinyin dictionaries exist, so the Hanzi menu item must be disabled.
        Import("ENCHINES", Sample)
        Import("CHPINYIN", Sample)
        CloseDict()
        Dim frm As frmMain = StartMain()
        Assert.That(frm.mnuCanjieEnglish.Enabled, [Is].False)
        Assert.That(frm.mnuEnglishPinyin.Enabled And Not frm.mnuEnglishPinyin.Checked, [Is].True)

        ' Switching must move the check mark, reopen the dictionary, and write CUR_TRANS to
        ' config.xml at once, before the window closes.
        frm.mnuEnglishPinyin.PerformClick()

        Assert.That(frm.mnuEnglishPinyin.Checked And Not frm.mnuPinyinEnglish.Checked, [Is].True)
        Assert.That(ListedWords(frm)(0), [Is].EqualTo("be fond of"))
        Assert.That(File.ReadAllText(sWorkDirectory & "\config.xml"), [Does].Contain("<option name=""CUR_TRANS"" value=""ENCHINES"" />"))
    End Sub
End Class
