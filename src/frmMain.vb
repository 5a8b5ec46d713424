' Runs the dictionary lookup window. On load it checks the registration or the trial period, picks
' the folder that holds the dictionary files, opens the current dictionary and fills lstFound from
' LookupWord. Typing in txtLookup does not refresh the list directly: TextChanged only arms a
' counter that tmrSleep_Tick advances, and RecreateWordList runs once the text has been still for
' iTimeLimit ticks. RecreateWordList first tries to select a prefix match already in alWords, and
' queries the dictionary again only when none is found. Choosing a word with Enter or a tap opens
' frmTranslated with that word's translations from alWords. The shared flag bMyAction marks
' changes the form makes itself, so the text and list handlers ignore them.
Imports InTheHand.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


    ''' <summary>
    ''' Entry point that runs the message loop with this form as the main window.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

#Region "Global Vars"

    ''' <summary>
    ''' Holds the clsDictWord items from the last LookupWord call; both the prefix check in
    ''' RecreateWordList and the translation lookup in GetSelectedWord search this list.
    ''' </summary>
    Private alWords As New ArrayList
    Private sLastWordTranslated As String = ""

    'Flag to suppress event handling while the form changes its own controls
    Private bMyAction As Boolean = False

    ''' <summary>
    ''' Set to True around each RecreateWordList call from the timer and the menus, and cleared
    ''' again afterwards.
    ''' </summary>
    Private bTextEntry As Boolean = False
    Private oSyncObj As New Object
    ''' <summary>
    ''' Number of timer ticks of unchanged text needed before the list refreshes; with 2, the
    ''' refresh runs on the second tick after the last keystroke.
    ''' </summary>
    Private iTimeLimit As Integer = 2
    ''' <summary>
    ''' Tick counter for the typing pause; TextChanged resets it to 0 and tmrSleep_Tick raises it,
    ''' always inside a lock on oSyncObj.
    ''' </summary>
    Private iEntryWait As Integer = 0
    ''' <summary>
    ''' Tracked by the focus handlers so the timer only counts while the user is typing in
    ''' txtLookup.
    ''' </summary>
    Private bTextFocused As Boolean = False
    Private bTextChanged As Boolean = False

    'Registration key bytes (56 bytes) - supply the product's key here
    Private btRpn As Byte() = New Byte(55) {}

#End Region

#Region "Translation Menu Setup"

    'Enable menus of available dictionaries and check the current translation
    Private Sub SetupTranMenus()
        Dim alDicts As ArrayList
        Dim mnuItems As MenuItem() = New MenuItem() {mnuPinyinEnglish, mnuCanjieEnglish, mnuEnglishPinyin}

        alDicts = GetAvlDictFiles()

        Dim i As Integer
        Dim sDesc, sFile As String

        ' Each of the three menus starts disabled and unchecked. It is enabled if its text equals
        ' the description of any available dictionary file, and checked if it matches the current
        ' translation. For example, if the only available file's description matches
        ' mnuPinyinEnglish's text, the other two stay greyed out.
        For i = LBound(mnuItems) To UBound(mnuItems)
            mnuItems(i).Enabled = False
            mnuItems(i).Checked = False

            For Each sFile In alDicts
                sDesc = GetTranslationDesc(sFile)
                If mnuItems(i).Text = sDesc Then
                    mnuItems(i).Enabled = True
                    Exit For
                End If
            Next

            If mnuItems(i).Text = GetTranslationDesc(sDictTranslation) Then
                mnuItems(i).Checked = True
            End If
        Next
    End Sub

#End Region

#Region "Form Events"

    'Load dict word list
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iWidth, iHeight As Integer

        Try
            ' Processes pending messages before the wait cursor appears and the long setup begins.
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor

            'Get application directory path
            sAppDirectory = Assembly.GetExecutingAssembly.Location
            sAppDirectory = Path.GetDirectoryName(sAppDirectory)

            If Not Directory.Exists("\My Documents\SyveNia") Then
                Directory.CreateDirectory("\My Documents\SyveNia")
            End If
            If Not Directory.Exists(sWorkDirectory) Then
                Directory.CreateDirectory(sWorkDirectory)
            End If

            'Set menu items from config
            mnuPinyinEnglish.Text = GetTranslationDesc("CHPINYIN")
            ' The menu texts come from the same GetTranslationDesc descriptions that
            ' SetupTranMenus compares against, so enabling and checking the menus depend on these
            ' assignments.
            mnuCanjieEnglish.Text = GetTranslationDesc("CHCANJIE")
            mnuEnglishPinyin.Text = GetTranslationDesc("ENCHINES")

            'Initialize config files if they don't exist
            LoadConfig()

            'Registration screen
            If Not IsRKOk(btRpn) Then
                ' iDaysExpired is assigned only when IsRKOk rejects btRpn. It counts days since
                ' the data folder was created, e.g. a folder made 10 days ago gives 10.
                iDaysExpired = CInt(DateDiff(DateInterval.DayOfYear, _
                                Directory.GetCreationTime("\My Documents\SyveNia"), _
                                DateTime.Today))

                ' After 30 days the registration dialog is required. Declining throws, and the
                ' Catch below shows the message and exits the application.
                If iDaysExpired > 30 Then
                    Dim frmReg As New RegistrationForm(btRpn)
                    frmReg.ShowDialog()
                    If frmReg.IsRegistered Then
                        SetRegKey(frmReg.Key)
                        BringToFront()
                    Else
                        'No grace period
                        Throw New Exception("Sorry, trial period has expired!")
                    End If
                End If
            End If

            'First try app directory
            Dim sDictFiles As String() = Directory.GetFiles(sAppDirectory, "*.dict")

            ' Dictionary files next to the executable take precedence; otherwise the data folder
            ' under My Documents is used.
            If sDictFiles.GetLength(0) > 0 Then
                'Use dictionary files in app directory
                sDictDirectory = sAppDirectory
            Else
                sDictDirectory = "\My Documents\SyveNia"
            End If


            Dim bIsCanjie As Boolean
            Dim fntChosen As Font

            'Setup dict translation files
            OpenDict()
            SetupTranMenus() 'Set selected dictionary translation

            ' Canjie entry uses a different font from the other translations, so the text box and
            ' list share whichever font GetChosenFont returns.
            bIsCanjie = (sDictTranslation = "CHCANJIE")
            fntChosen = GetChosenFont(bIsCanjie)
            txtLookup.Font = fntChosen

            With lstFound
                'Scale column size and listbox font based on device resolution
                iWidth = .Width
                iHeight = .Height

                ' The single column takes 90% of the list width, e.g. a 240-pixel list gives a
                ' 216-pixel column.
                .Columns.Item(0).Width = CInt(iWidth * 0.9)
                .Activation = ItemActivation.OneClick
                .Font = fntChosen
                ' The size captured before the font change is put back, so the list keeps its
                ' original dimensions.
                .Width = iWidth
                .Height = iHeight
            End With

            bTextEntry = True
            ' The text box is still empty here, so RecreateWordList always reloads the full list
            ' through LookupWord.
            RecreateWordList()  'Display listbox
            bTextEntry = False

            Cursor.Current = Cursors.Default

            ' The warning appears only during a trial day from 1 to 30, e.g. day 10 reports 20
            ' days left. Day 0 shows nothing.
            If iDaysExpired > 0 And iDaysExpired <= 30 Then
                Dim sMsg As String = "You're using trial version" & vbCrLf
                sMsg = sMsg & CStr(30 - iDaysExpired) & " days left. Please register!"
                MsgBox(sMsg, , "Warning")
            End If

            txtLookup.Focus()

        Catch ex As Exception
            Cursor.Current = Cursors.Default

            ' Any failure during setup, including an expired trial, ends the application after the
            ' message.
            bTextEntry = False
            MsgBox("Error initializing dictionary: " & ex.Message)
            Application.Exit()
        End Try
    End Sub

    Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Suppresses text and list handlers while the form shuts down. Moving focus to
            ' lstFound lets txtLookup's LostFocus handler turn the input panel off.
            bMyAction = True
            lstFound.Focus()
            ' The timer stops before CloseDict so no tick can run RecreateWordList against a
            ' closed dictionary.
            tmrSleep.Enabled = False
            CloseDict()
            SaveConfig()
        Catch ex As Exception
            MsgBox("Error closing dictionary: " & ex.Message)
        Finally
            bMyAction = False
        End Try

    End Sub

#End Region


#Region "Populate Word List"

    Private Sub RecreateWordList()
        ' The caller's bMyAction value is saved and restored at the end rather than cleared, so
        ' callers that already set it keep their suppression.
        Dim bPrevAction As Boolean = bMyAction
        bMyAction = True

        Try
            Dim sWord As String = txtLookup.Text
            Dim itWord As ListViewItem

            ' Non-Canjie lookups are lowercased before matching; Canjie input is matched as typed.
            If sDictTranslation <> "CHCANJIE" Then
                sWord = sWord.ToLower
            End If

            'If word is first or found as subset of word in wordlist
            Dim bScrolled As Boolean = False
            ' With non-empty text, the first word in alWords that starts with the text is selected
            ' without touching the dictionary. For example, with "ni", "nian", "nin" loaded,
            ' typing "nia" selects "nian". Empty text always falls through to a reload.
            If Len(sWord) > 0 Then
                Dim word As clsDictWord
                For Each word In alWords
                    If word.sWord.StartsWith(sWord) Then
                        Dim bSelMove As Boolean = True

                        ' If the matching word is already the selected item, the selection is left
                        ' alone.
                        If lstFound.SelectedIndices.Count > 0 Then
                            Dim it As ListViewItem
                            it = lstFound.Items.Item(lstFound.SelectedIndices(0))
                            If it.Text = word.sWord Then
                                bSelMove = False
                            End If
                        End If

                        If bSelMove Then
                            For Each item As ListViewItem In lstFound.Items
                                If item.Text = word.sWord Then
                                    item.Selected = True
                                    Exit For
                                End If
                            Next
                        End If

                        bScrolled = True
                        Exit For
                    End If
                Next
            End If

            ' No prefix match in the current list, so the dictionary is queried again and the list
            ' is rebuilt from scratch.
            If Not bScrolled Then
                'Repopulate word list from dict file
                alWords = LookupWord(sWord)

                With lstFound
                    Cursor.Current = Cursors.WaitCursor

                    ' BeginUpdate and EndUpdate stop the list from redrawing for each added item.
                    .BeginUpdate()
                    .Items.Clear()

                    For Each word As clsDictWord In alWords
                        itWord = New ListViewItem(word.sWord)
                        .Items.Add(itWord)
                    Next

                    .EndUpdate()

                    'Set the selected item
                    Cursor.Current = Cursors.Default

                    ' After a reload the first item is selected, so Enter in the text box always
                    ' has a word to translate when the list is non-empty.
                    If alWords.Count > 0 Then
                        Dim item As ListViewItem
                        item = .Items.Item(0)
                        item.Selected = True
                    End If
                End With
            End If

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Error populating word list: " & ex.Message)
        End Try

        bMyAction = bPrevAction
    End Sub

#End Region

#Region "Lookup Box Events"

    Private Sub txtLookup_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLookup.TextChanged
        ' Changes the form makes itself under bMyAction do not start the typing-pause countdown.
        If bMyAction Then Exit Sub

        bTextChanged = True

        SyncLock oSyncObj
            ' Each keystroke restarts the countdown, so the refresh waits until typing pauses.
            iEntryWait = 0
        End SyncLock
    End Sub

#End Region

#Region "Show Translations"

    'Get clsDictWord object from translation
    Private Function GetSelectedWord(ByVal sWord As String) As clsDictWord
        ' Linear search returning the first word whose text equals sWord exactly, or Nothing if
        ' none does.
        For Each word As clsDictWord In alWords
            If word.sWord = sWord Then
                Return word
            End If
        Next

        Return Nothing
    End Function

    'Display translations
    Private Sub ShowTranslations(ByVal sWord As String)

        Try
            bMyAction = True

            ' The word shown is taken from the current list selection. With no selection, sCurWord
            ' stays empty, GetSelectedWord finds nothing and the dialog opens blank.
            Dim sCurWord As String = ""
            If lstFound.SelectedIndices.Count > 0 Then
                Dim it As ListViewItem
                it = lstFound.Items.Item(lstFound.SelectedIndices(0))
                sCurWord = it.Text
            End If
            sLastWordTranslated = sCurWord

            Dim frmTrans As New frmTranslated

            'Populate translation textbox
            frmTrans.txtTranslated.Text = ""
            Dim clsWord As clsDictWord = Me.GetSelectedWord(sCurWord)
            If Not clsWord Is Nothing Then
                Dim sTran As String
                ' Each translation goes on its own line in the dialog's text box.
                For Each sTran In clsWord.alTrans
                    With frmTrans
                        .txtTranslated.Text = .txtTranslated.Text & sTran & vbCrLf
                    End With
                Next
            End If

            'Show dialog
            frmTrans.ShowDialog()
            Me.BringToFront()
            lstFound.Focus()

        Catch ex As Exception
            MsgBox("Error displaying translations: " & ex.Message)
        Finally
            ' bMyAction is cleared here rather than restored to an earlier value.
            bTextEntry = False
            bMyAction = False
        End Try
    End Sub

#End Region
#Region "Translation Menu"

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Cursor.Current = Cursors.WaitCursor

            ' The dictionary is closed and reopened before the list is rebuilt from the current
            ' text.
            CloseDict()
            OpenDict()

            RecreateWordList()

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Error refreshing screen: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        Try
            ' Clearing the text under bMyAction keeps TextChanged from arming the timer. The list
            ' is then rebuilt at once with empty text instead.
            bMyAction = True

            txtLookup.Text = ""

            bMyAction = False

            bTextEntry = True
            RecreateWordList()
            bTextEntry = False

            With txtLookup
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
                .Focus()
            End With

        Catch ex As Exception
            bMyAction = False
            bTextEntry = False

            MsgBox("Error clearing word: " & ex.Message)

        End Try
    End Sub

    'Set new translation file as default - Reset selected menu radio button
    Private Sub SetNewTranslation(ByVal sTranDesc As String)

        Try
            Cursor.Current = Cursors.WaitCursor

            'Reopen word file
            Dim sTranName As String = GetTranslationName(sTranDesc)

            ' CloseDict runs before the CUR_TRANS option changes, and OpenDict runs only after
            ' SaveConfig, so the reopen happens once the new choice is stored.
            CloseDict()
            SetOption("CUR_TRANS", sTranName)
            SaveConfig()
            OpenDict()

            'Reload word list
            bMyAction = True
            txtLookup.Text = ""
            bMyAction = False

            SetupTranMenus()

            'Switch between traditional and simplified fonts
            Dim bIsCanjie As Boolean
            Dim fntChosen As Font
            bIsCanjie = (sDictTranslation = "CHCANJIE")
            fntChosen = GetChosenFont(bIsCanjie)
            txtLookup.Font = fntChosen

            With lstFound
                'Scale listbox font based on device resolution
                Dim iWidth, iHeight As Integer

                iWidth = .Width
                iHeight = .Height

                .Font = fntChosen
                .Width = iWidth
                .Height = iHeight
            End With

            bTextEntry = True
            RecreateWordList()
            bTextEntry = False

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            bMyAction = False
            bTextEntry = False
            MsgBox("Error refreshing screen: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuPinyinEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPinyinEnglish.Click
        ' Each translation menu passes its own text, which SetNewTranslation maps back to a
        ' translation name with GetTranslationName.
        SetNewTranslation(mnuPinyinEnglish.Text)
    End Sub

    Private Sub mnuCanjieEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCanjieEnglish.Click
        SetNewTranslation(mnuCanjieEnglish.Text)
    End Sub

    Private Sub mnuEnglishPinyin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnglishPinyin.Click
        SetNewTranslation(mnuEnglishPinyin.Text)
    End Sub

    'Enable input panel
    Private Sub txtLookup_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLookup.GotFocus
        Try
            ' Errors from the input panel are ignored so focus changes never show a message.
            bTextFocused = True
            If Not sipObj.Enabled Then
                sipObj.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Disable input panel
    Private Sub txtLookup_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLookup.LostFocus
        Try
            bTextFocused = False
            If sipObj.Enabled Then
                sipObj.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Options Menu"

    'Settings
    Private Sub mnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings.Click

        ' The text and list are emptied without triggering the timer before the options dialog
        ' opens.
        bMyAction = True
        txtLookup.Text = ""
        lstFound.Items.Clear()
        bMyAction = False

        Dim frmOpt As New frmOptions(btRpn)
        frmOpt.ShowDialog()
        ' After the dialog, the menus and fonts are refreshed and the list is reloaded, since the
        ' options may have changed the available dictionaries or the translation.
        SetupTranMenus()

        Dim bIsCanjie As Boolean
        Dim fntChosen As Font
        bIsCanjie = (sDictTranslation = "CHCANJIE")
        fntChosen = GetChosenFont(bIsCanjie)
        txtLookup.Font = fntChosen

        With lstFound
            'Scale listbox font
            Dim iWidth, iHeight As Integer

            iWidth = .Width
            iHeight = .Height

            .Font = fntChosen
            .Width = iWidth
            .Height = iHeight
        End With

        RecreateWordList()

        With txtLookup
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
            .Focus()
        End With
    End Sub

    'About
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frmAbt As New frmAbout(btRpn)
        frmAbt.ShowDialog()

        Me.BringToFront()

        With txtLookup
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
            .Focus()
        End With
    End Sub

#End Region

#Region "Textbox Selection"
    Private Sub txtLookup_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLookup.KeyPress

        ' Ignored while the form changes controls itself or the text box is empty.
        If bMyAction Or Len(txtLookup.Text) = 0 Then Exit Sub

        ' Enter (character 13) opens the translations of the selected word. Marking it handled
        ' keeps the key from reaching the text box.
        If e.KeyChar = Chr(13) Then
            If lstFound.SelectedIndices.Count = 0 Then Return

            Dim it As ListViewItem
            it = lstFound.Items.Item(lstFound.SelectedIndices(0))

            ShowTranslations(it.Text)
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Edit Menu"

    Private Sub editMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editMenu.Popup
        ' Paste is offered only when the clipboard holds text, and Clear only when the text box is
        ' non-empty.
        mnuEditPaste.Enabled = clsClipboard.IsClipboardTextAvailable
        mnuEditClear.Enabled = (Not Len(txtLookup.Text) = 0)
    End Sub

    'Cut current selection and place into clipboard
    Private Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        ' Copies the whole text box contents, not just the selection, and clears the box only if
        ' the clipboard write succeeded.
        If clsClipboard.SetClipboardText(txtLookup.Text) Then
            mnuClear_Click(Nothing, Nothing)
        End If
    End Sub

    'Copy current selection
    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        clsClipboard.SetClipboardText(txtLookup.Text)
    End Sub

    'Paste clipboard text if available and select it
    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Dim sClipText As String = clsClipboard.GetClipboardText
        If Not sClipText Is Nothing Then
            With txtLookup
                ' Setting Text fires TextChanged with bMyAction off, so the pasted word refreshes
                ' the list through the timer countdown.
                .Text = sClipText
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
                .Focus()
            End With
        End If
    End Sub

    'Clear text and clear selection
    Private Sub mnuEditClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditClear.Click
        mnuClear_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Sleep Timer"
    'Wait for user to key in entire word
    Private Sub tmrSleep_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tmrSleep.Tick

        'Determine sleeping frequency - Wait for user to finish keying in word
        If bTextFocused And bTextChanged And iEntryWait < iTimeLimit Then
            SyncLock oSyncObj
                iEntryWait += 1
            End SyncLock
        End If

        'Text box hasn't changed for a while - Refresh the word list
        If iEntryWait >= iTimeLimit Then
            bTextEntry = True
            RecreateWordList()
            bTextEntry = False

            SyncLock oSyncObj
                iEntryWait = 0
                bTextChanged = False
            End SyncLock
        End If

        'If textbox has lost focus then end timer count
        If (Not bTextFocused Or Not bTextChanged) And iEntryWait <> 0 Then
            SyncLock oSyncObj
                iEntryWait = 0
                bTextChanged = False
            End SyncLock
        End If

    End Sub
#End Region

#Region "Word List Events"

    Private Sub lstFound_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFound.ItemActivate
        ' With OneClick activation set on load, a single tap activates an item.
        If lstFound.SelectedIndices.Count = 0 Or bMyAction Then Exit Sub

        ' Only activations while the list has focus are acted on. The word is copied into
        ' txtLookup under bMyAction so no timer refresh follows, then its translations are shown.
        If lstFound.Focused Then
            bMyAction = True

            Dim it As ListViewItem
            it = lstFound.Items.Item(lstFound.SelectedIndices(0))

            txtLookup.Text = it.Text
            bMyAction = False
            ShowTranslations(it.Text)
        End If
    End Sub
#End Region

End Class
