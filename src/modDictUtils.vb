' Turns a CEDICT text file into a sorted record file (.dict) and a value file (.tran), then
' answers lookups by listing entries from the first key not below the query. CreateDictFile parses
' each entry and uses sDictTranslation to rearrange Hanzi, Pinyin and English into a key and a
' '||'-joined value. It merges repeated keys in a Hashtable and hands everything to WriteOutFile.
' OpenDict loads the header into shared globals and caches the middle key. LookupWord picks a half
' by that key, DoBinarySearch narrows it, and ReadWordList reads forward. CloseDict clears the
' file globals so the next lookup reopens the pair.
Option Explicit On 

Imports System.IO
Imports System.Text

Module modDictUtils
    ''' <summary>
    ''' Opening and closing bracket kinds, paired by index, whose spans GetEnDictWord cuts out of an
    ''' English key.
    ''' </summary>
    Private chEnIBeg() As Char = New Char() {"("c, "["c, "<"c, "{"c}
    Private chEnIEnd() As Char = New Char() {")"c, "]"c, ">"c, "}"c}
    Private chRemAfter() As Char = New Char() {","c, ")"c}

    ''' <summary>
    ''' Returns True after a full import and False after any error, which is shown in a message box
    ''' rather than thrown. pBar may be Nothing, but lbl is written unconditionally.
    ''' sDictTranslation must already hold CHPINYIN, CHCANJIE or ENCHINES, since it picks the key
    ''' layout here and the output file names in WriteOutFile.
    ''' </summary>
    Public Function CreateDictFile(ByVal sFileName As String, ByRef pBar As ProgressBar, ByRef lbl As Windows.Forms.Label) As Boolean
        Dim fsDict As FileStream = Nothing
        Dim htWords As New Hashtable
        Dim alWords As New ArrayList
        Dim sWord As String
        Dim sLine As String
        Dim sRec() As String
        Dim iMaxWordLen As Integer = 0
        Dim iSlot As Integer
        Dim iLineNo As Integer = 0
        Dim iPcent As Integer
        Dim iLastPcent As Integer = 0
        Dim dtStart As Date = Date.Now
        Dim dtDone As Date

        Try
            fsDict = New FileStream(sFileName, FileMode.Open)
            Dim srRead As StreamReader = New StreamReader(fsDict)
            If Not (pBar Is Nothing) Then
                pBar.Minimum = 0
                pBar.Maximum = 100
                Application.DoEvents()
            End If

            sLine = Nothing
            sLine = srRead.ReadLine
            iLineNo = 1

            If sLine Is Nothing Then Throw New Exception("The file is empty")
            ' CurrentEncoding reflects byte-order-mark detection only after the first read, so
            ' this check follows ReadLine. IsNot compares references, so it passes only when the
            ' reader reports the shared Encoding.UTF8 instance.
            If srRead.CurrentEncoding IsNot Encoding.UTF8 Then Throw New Exception("The file encoding is not UTF-8")
            If Not sLine.StartsWith("# CEDICT") Then Throw New Exception("This file is not in CEDICT format")

            Dim sTrans As String = sDictTranslation
            lbl.Text = "Starting import from CEDict file"
            Application.DoEvents()

            sLine = srRead.ReadLine
            iLineNo = 2
            Do While Not sLine Is Nothing
                ' Blank lines are skipped but still counted, so error messages and progress report
                ' real file line numbers.
                If Len(sLine) > 0 Then
                    Dim iBeg As Integer = sLine.IndexOf("["c)
                    If iBeg < 0 Then Throw New Exception("Invalid CEDICT line " & iLineNo & " - Missing '['")
                    Dim iEnd As Integer = sLine.IndexOf("]"c)
                    If iEnd < 0 Then Throw New Exception("Invalid CEDICT line " & iLineNo & " - Missing ']'")
                    Dim iSpace As Integer = sLine.IndexOf(" "c)
                    If (iSpace < 0) Or (iSpace >= iBeg) Then Throw New Exception("Invalid CEDICT line " & iLineNo & " - Missing one of traditional/simplified Hanzi")

                    ' Entries read 'trad simp [pin1 yin1] /gloss/'. Only the text between the
                    ' first space and '[' is kept, which is the simplified form.
                    Dim sCHChinese As String = sLine.Substring(iSpace + 1, iBeg - iSpace - 1).Trim
                    If Len(sCHChinese) = 0 Then Throw New Exception("Invalid CEDICT line " & iLineNo & " - Missing Hanzi")

                    Dim sPinyin As String = sLine.Substring(iBeg + 1, iEnd - iBeg - 1).Trim
                    ' Spaces are removed so 'zhong1 guo2' is stored as the key 'zhong1guo2'.
                    ' LookupWord strips spaces from a Pinyin query to match.
                    sPinyin = sPinyin.Replace(" ", "")
                    If Len(sPinyin) = 0 Then Throw New Exception("Invalid CEDICT line " & iLineNo & " - Missing Pinyin")

                    Dim sEnglish As String = sLine.Substring(iEnd + 1).Trim
                    ' GetCorrectEnglish first turns a '/' inside parentheses into a space; then
                    ' every remaining '/' and ';' becomes '|', the separator between alternative
                    ' glosses. Example: '/eat (rice/food); dine/' becomes '|eat (rice food)|
                    ' dine|'.
                    sEnglish = GetCorrectEnglish(sEnglish).Replace("/"c, "|"c).Replace(";"c, "|"c)
                    If Len(sEnglish) = 0 Then Throw New Exception("Invalid CEDICT line " & iLineNo & " - Missing english translation")

                    ' One leading and one trailing '|' are dropped, so the example above ends as
                    ' 'eat (rice food)| dine'.
                    If sEnglish.StartsWith("|") And Len(sEnglish) > 1 Then sEnglish = sEnglish.Substring(1)
                    If sEnglish.EndsWith("|") And Len(sEnglish) > 1 Then sEnglish = sEnglish.Substring(0, sEnglish.Length - 1)

                    ' The mode decides key and value. CHPINYIN keys by Pinyin and stores
                    ' 'hanzi||gloss'. CHCANJIE keys by Hanzi and stores 'pinyin||gloss'. ENCHINES
                    ' keys by the glosses and stores 'hanzi||pinyin'. After this block sPinyin
                    ' holds the key text and sEnglish the value.
                    If sTrans = "CHPINYIN" Then
                        sEnglish = sCHChinese & "||" & sEnglish
                    ElseIf sTrans = "CHCANJIE" Then
                        sEnglish = sPinyin & "||" & sEnglish
                        sPinyin = sCHChinese
                    ElseIf sTrans = "ENCHINES" Then
                        sCHChinese = sCHChinese & "||" & sPinyin
                        sPinyin = sEnglish
                        sEnglish = sCHChinese
                    Else
                        Throw New Exception("Unsupported translation mode - " & sTrans)
                    End If

                    ' Only CHPINYIN stores the key as is; the other modes take the Else branch.
                    ' iMaxWordLen counts characters and becomes the width WriteOutFile pads every
                    ' key to.
                    If (sTrans = "CHPINYIN") Or (sTrans = "") Then
                        If (iMaxWordLen < sPinyin.Length) Then iMaxWordLen = sPinyin.Length

                        ' A key that repeats, on any later line, is merged. The value then grows
                        ' as 'hanzi||gloss||hanzi||gloss', the pair layout that GetPrettyTran
                        ' numbers.
                        If htWords.Contains(sPinyin) = False Then
                            alWords.Add(sPinyin)
                            htWords.Item(sPinyin) = sEnglish
                        Else
                            htWords.Item(sPinyin) &= "||" & sEnglish
                        End If
                    Else
                        ' Each alternative becomes its own key sharing the same value, so 'eat
                        ' (rice food)| dine' yields the keys 'eat' and 'dine'. Parts that clean to
                        ' an empty string are skipped.
                        sRec = sPinyin.Split("|"c)
                        For iSlot = LBound(sRec) To UBound(sRec)
                            sWord = GetEnDictWord(sRec(iSlot))
                            If Len(sWord) > 0 Then
                                If (iMaxWordLen < sWord.Length) Then iMaxWordLen = sWord.Length

                                If htWords.Contains(sWord) = False Then
                                    alWords.Add(sWord)
                                    htWords.Item(sWord) = sEnglish
                                Else
                                    htWords.Item(sWord) &= "||" & sEnglish
                                End If
                            End If
                        Next
                    End If
                End If

                If (Not (pBar Is Nothing)) AndAlso (fsDict.Length > 0) Then
                    ' The position is that of the underlying stream, which the reader advances in
                    ' buffered chunks, so the percentage can run ahead of the lines handled.
                    ' Example: byte 512 of 2048 gives 25.
                    iPcent = CInt(fsDict.Position) * 100 / CInt(fsDict.Length)
                    If iPcent <> iLastPcent Then
                        lbl.Text = CStr(iLineNo - 1) & " lines imported, " & CStr(iPcent) & "% completed."
                        pBar.Value = iPcent
                        iLastPcent = iPcent
                        Application.DoEvents()
                    End If
                End If

                sLine = srRead.ReadLine
                iLineNo += 1
            Loop

            If Not (pBar Is Nothing) Then pBar.Value = pBar.Maximum
            dtDone = Date.Now

            lbl.Text = CStr(iLineNo - 1) & " lines imported in " & CStr(DateDiff(DateInterval.Second, dtStart, dtDone)) & " seconds!"
            Application.DoEvents()

            fsDict.Close()
            fsDict = Nothing

            ' Exceptions from WriteOutFile reach the Catch below, so write failures also end in a
            ' message box and False.
            WriteOutFile(htWords, alWords, iMaxWordLen, pBar, lbl)

        Catch ex As Exception
            MsgBox("Error loading dictionary: " & ex.Message)
            Return False

        Finally
            If Not (fsDict Is Nothing) Then
                fsDict.Flush()
                fsDict.Close()
                fsDict = Nothing
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Replaces the first '/' inside each parenthesized group with a space, so the later '/'-to-'|'
    ''' step does not split that text. Only the first slash per group changes: '(a/b/c)' becomes '(a
    ''' b/c)'. Since one character replaces one, iEnd stays valid for the next search.
    ''' </summary>
    Private Function GetCorrectEnglish(ByVal sWord As String) As String
    Dim iBeg As Integer = sWord.IndexOf("("c)
    Dim iEnd As Integer
    Dim iSlash As Integer

        Do While iBeg >= 0
            iSlash = sWord.IndexOf("/"c, iBeg)
            If (iSlash) < 0 Then Exit Do

            iEnd = sWord.IndexOf(")"c, iBeg)
            If (iEnd < 0) Then Exit Do

            If (iSlash > iBeg) And (iSlash < iEnd) Then sWord = sWord.Substring(0, iSlash) & " " & sWord.Substring(iSlash + 1)

            iBeg = sWord.IndexOf("("c, iEnd)
        Loop

        Return sWord
    End Function

    ''' <summary>
    ''' Reduces one English alternative to a lowercase key, or returns an empty string to drop it.
    ''' Example: 'to run (fast), quickly' loses the bracketed span, is cut at the comma and loses
    ''' 'to ', giving 'run'.
    ''' </summary>
    Private Function GetEnDictWord(ByVal sWord As String) As String
    Dim iOpen As Integer
    Dim iClose As Integer
    Dim iSlot As Integer
    Dim sKeep As String
    Dim sRest As String
    Dim iCut As Integer
    Dim iLen As Integer
    Dim chBeg As Char

        sWord = sWord.Replace("""", "")
        sWord = sWord.Replace("'", "")
        sWord = sWord.Replace("...", "")
        sWord = sWord.Replace("?", "")
        sWord = sWord.Trim()

        For iSlot = LBound(chEnIBeg) To UBound(chEnIBeg)
            iOpen = sWord.IndexOf(chEnIBeg(iSlot))

            ' An opener goes together with everything up to the next closer of its kind. With no
            ' closer, or a closer as the last character, everything from the opener on is dropped.
            ' The search repeats after each cut, so every span of that kind is removed.
            Do While iOpen >= 0
                sKeep = sWord.Substring(0, iOpen)
                sRest = ""

                iClose = sWord.IndexOf(chEnIEnd(iSlot), iOpen)
                If iClose >= 0 And iClose < sWord.Length - 1 Then sRest = sWord.Substring(iClose + 1)

                sWord = (sKeep & sRest).Trim()
                iOpen = sWord.IndexOf(chEnIBeg(iSlot))
            Loop
        Next

        ' After bracket removal the key is cut at the first comma, then at any stray ')'.
        For iSlot = LBound(chRemAfter) To UBound(chRemAfter)
            iCut = sWord.IndexOf(chRemAfter(iSlot))
            If iCut >= 0 Then sWord = sWord.Substring(0, iCut).Trim
        Next

        ' Only one leading word is removed, and the test is case-sensitive, so 'A cat' keeps its
        ' article and ends as 'a cat'.
        If sWord.StartsWith("a ") Then
            sWord = sWord.Substring(2).Trim()
        ElseIf sWord.StartsWith("the ") Then
            sWord = sWord.Substring(4).Trim()
        ElseIf sWord.StartsWith("to ") Then
            sWord = sWord.Substring(3).Trim()
        ElseIf sWord.StartsWith("see ") Then
            ' A 'see ...' cross-reference is kept whole only when its UTF-8 byte count equals its
            ' character count, i.e. plain ASCII.
            iLen = Encoding.UTF8.GetEncoder().GetByteCount(sWord.ToCharArray, 0, Len(sWord), True)
            If iLen <> sWord.Length Then Return ""
        End If

        If sWord.Length > 0 Then
            chBeg = sWord(0)
            If (chBeg = "-"c) Or (Char.IsDigit(chBeg)) Or (sWord.Length > 50) Then Return ""
        End If

        Return sWord.Trim().ToLower()
    End Function

    ''' <summary>
    ''' Sorts the keys and writes the .dict and .tran files named after sDictTranslation, replacing
    ''' any existing pair. Errors are rethrown. On success both collections passed in are emptied
    ''' through their ByRef parameters.
    ''' </summary>
    Private Sub WriteOutFile(ByRef htWords As Hashtable, ByRef alWords As ArrayList, ByVal iMaxWordLen As Integer, ByRef pBar As ProgressBar, ByRef lbl As Windows.Forms.Label)
        Dim fsDict As FileStream = Nothing
        Dim fsTran As FileStream = Nothing
        Dim dtStart As Date = Date.Now
        Dim dtDone As Date

        Try
            If Not (pBar Is Nothing) Then
                pBar.Minimum = 0
                pBar.Maximum = 100
                Application.DoEvents()
            End If

            ' first sort the dictionary
            Dim sDictFile As String = sDictDirectory & "\" & sDictTranslation & ".dict"
            Dim sTranFile As String = sDictDirectory & "\" & sDictTranslation & ".tran"
            Dim iTotWords As Integer
            Dim iLastPcent As Integer
            Dim iWordPcent As Integer
            Dim iPcent As Integer
            Dim dictWriter As BinaryWriter
            Dim tranWriter As BinaryWriter

            lbl.Text = "Sorting dictionary entries"
            Application.DoEvents()

            If alWords Is Nothing Then
                alWords = New ArrayList
                alWords.AddRange(htWords.Keys)
            End If
            ' DoBinarySearch compares keys with VB's < and >, so lookups depend on this sort
            ' producing that same order.
            alWords.Sort(New clsStrComparer)

            ' write word count, maxword length, and translation type to dictionary
            iTotWords = alWords.Count
            iLastPcent = 0
            iWordPcent = 0

            lbl.Text = "Starting export to dictionary database"
            Application.DoEvents()

            fsDict = New FileStream(sDictFile, FileMode.Create)
            dictWriter = New BinaryWriter(fsDict)
            ' The stored key length is taken before CHCANJIE tripling, and OpenDict triples it
            ' again on reading, so both sides compute the same record stride. The mode is padded
            ' to 8 characters, the length of each supported name, so it reads back unchanged.
            With dictWriter
                .Write(sDictID)
                .Write(iDictVer)
                .Write(iTotWords)
                .Write(iMaxWordLen)
                .Write(sDictTranslation.PadRight(8))
            End With

            fsTran = New FileStream(sTranFile, FileMode.Create)
            tranWriter = New BinaryWriter(fsTran)
            With tranWriter
                .Write(sDictID)
                .Write(iDictVer)
            End With

            ' CHCANJIE keys are Hanzi, which UTF-8 commonly encodes in three bytes each, so the
            ' byte width is three times the character maximum.
            If sDictTranslation = "CHCANJIE" Then iMaxWordLen *= 3

            For Each sWord As String In alWords
                Dim sFound As String = htWords.Item(sWord)
                Dim iLen As Integer

                ' Pads by byte count so every record's string encodes to iMaxWordLen bytes; the
                ' longest word is checked the same way and gets no padding. With a one-byte length
                ' prefix and the Int32 offset this makes iMaxWordLen + 5 bytes per record, as
                ' GetRecOffset assumes. The prefix stays one byte only while the padded length is
                ' below 128.
                If sWord.Length <= iMaxWordLen Then
                    iLen = Encoding.UTF8.GetEncoder().GetByteCount(sWord.ToCharArray, 0, Len(sWord), True)
                    If (iMaxWordLen < iLen) Then Throw New Exception("Word '" & sWord & "' is larger than buffer")
                    If (sDictTranslation <> "CHCANJIE") AndAlso (iLen <> sWord.Length) Then Throw New Exception("Word '" & sWord & "' contains improper symbols")

                    sWord = sWord & New String(" "c, iMaxWordLen - iLen)
                End If

                dictWriter.Write(sWord)
                ' The offset is the .tran position just before the value is written, where its
                ' length prefix starts, which ReadTranslation seeks to directly.
                dictWriter.Write(CInt(fsTran.Position))
                tranWriter.Write(sFound)

                iWordPcent += 1
                If (Not (pBar Is Nothing)) AndAlso (iTotWords > 0) Then
                    iPcent = iWordPcent * 100 / iTotWords
                    If iPcent <> iLastPcent Then
                        lbl.Text = CStr(iWordPcent) & " words exported, " & CStr(iPcent) & "% completed."
                        pBar.Value = iPcent
                        iLastPcent = iPcent
                        Application.DoEvents()
                    End If
                End If
            Next

            If Not (pBar Is Nothing) Then pBar.Value = pBar.Maximum

            ' now save off ensure word list and translations has been buffered out
            fsDict.Flush()
            fsDict.Close()
            fsDict = Nothing

            fsTran.Flush()
            fsTran.Close()
            fsTran = Nothing
            dtDone = Date.Now

            ' spit out to user how this went
            lbl.Text = CStr(iTotWords) & " words exported in " & CStr(DateDiff(DateInterval.Second, dtStart, dtDone)) & " seconds!"
            Application.DoEvents()

            htWords.Clear()
            alWords.Clear()

        Catch ex As Exception
            Throw ex

        Finally
            If (Not fsDict Is Nothing) Then
                fsDict.Flush()
                fsDict.Close()
            End If

            If (Not fsTran Is Nothing) Then
                fsTran.Flush()
                fsTran.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Byte offset of a record in .dict, with the record number clamped to the valid range.
    ''' Example: with iDictWordLen 10, record 3 starts 3 * 15 = 45 bytes after the header. An empty
    ''' dictionary maps every record to the header end.
    ''' </summary>
    Private Function GetRecOffset(ByVal iRecNo As Integer) As Integer
        If iRecNo < 0 Then
            iRecNo = 0

        ElseIf iDictWordCount = 0 Then
            iRecNo = 0

        ElseIf iRecNo >= iDictWordCount Then
            iRecNo = iDictWordCount - 1

        End If

        Return iDictHeaderLen + (iRecNo * (iDictWordLen + 5))
    End Function

    ''' <summary>
    ''' Reads one record through the shared dictReader, which must wrap fileDict as OpenDict sets it
    ''' up. Returns Nothing for an empty dictionary or for a record that would run past the end of
    ''' the file.
    ''' </summary>
    Private Function ReadDictWord(ByVal iRecNo As Integer) As clsDictWord
        Dim dw As clsDictWord
        Dim iSeekTo As Integer

        If (iDictWordCount = 0) Or (iDictWordLen = 0) Then Return Nothing

        If iRecNo < 0 Then
            iRecNo = 0

        ElseIf iDictWordCount = 0 Then
            iRecNo = 0

        ElseIf iRecNo >= iDictWordCount Then
            iRecNo = iDictWordCount - 1

        End If

        iSeekTo = GetRecOffset(iRecNo)
        With fileDict
            If (iSeekTo + iDictWordLen) > .Length Then
                Return Nothing
            End If

            .Seek(iSeekTo, SeekOrigin.Begin)
        End With

        dw = New clsDictWord
        With dw
            .iRecNo = iRecNo
            ' Trim removes the padding WriteOutFile added to reach the fixed width.
            .sWord = dictReader.ReadString.Trim
            .iTranOfs = dictReader.ReadInt32
        End With

        Return dw
    End Function

    ''' <summary>
    ''' Returns an empty string for an empty dictionary or an offset at or past the end. Seeking
    ''' fileTran leaves fileDict's position untouched, which ReadWordList relies on between records.
    ''' </summary>
    Private Function ReadTranslation(ByVal iTranOfs As Integer) As String
        If (iDictWordCount = 0) Or (iDictWordLen = 0) Then Return ""

        With fileTran
            If iTranOfs >= .Length Then
                Return ""
            End If

            .Seek(iTranOfs, SeekOrigin.Begin)
        End With

        Return tranReader.ReadString
    End Function

    ''' <summary>
    ''' Opens the .dict/.tran pair for CUR_TRANS, creating header-only files when they are missing,
    ''' and caches the middle word for LookupWord. Does nothing while a dictionary is already open.
    ''' A pair with a bad ID or version is closed again before the error is thrown.
    ''' </summary>
    Public Sub OpenDict()
        If Not (fileDict Is Nothing) Then Return

        ' CUR_TRANS only chooses which pair to open; the mode used afterwards is the one stored in
        ' the .dict header.
        Dim sTrans As String = GetOption("CUR_TRANS", "CHPINYIN")
        Dim sDictFile As String = sDictDirectory & "\" & sTrans & ".dict"
        Dim sTranFile As String = sDictDirectory & "\" & sTrans & ".tran"
        Dim iVersion As Integer
        Dim dictWriter As BinaryWriter
        Dim tranWriter As BinaryWriter
        Dim dtMid As clsDictWord

        fileDict = New FileStream(sDictFile, FileMode.OpenOrCreate)
        modGlobals.dictReader = New BinaryReader(fileDict)
        fileTran = New FileStream(sTranFile, FileMode.OpenOrCreate)
        modGlobals.tranReader = New BinaryReader(fileTran)

        ' A file shorter than the header, such as a newly created empty one, gets a header for
        ' zero words of zero width, so the reads below succeed and lookups see an empty
        ' dictionary.
        If fileDict.Length < iDictHeaderLen Then
            dictWriter = New BinaryWriter(fileDict)
            With dictWriter
                .Write(sDictID)
                .Write(iDictVer)
                .Write(0)
                .Write(0)
                .Write(sTrans.PadRight(8))
            End With

            ' must close and reopen as it seems that BinaryWriter must die to write changes
            fileDict.Flush()
            fileDict.Close()
            fileDict = New FileStream(sDictFile, FileMode.OpenOrCreate)
            modGlobals.dictReader = New BinaryReader(fileDict)
        End If

        With modGlobals.dictReader
            If CStr(.ReadChars(2)) <> sDictID Then CloseDict() : Throw New Exception("Invalid dictionary file!")
            iVersion = .ReadInt32
            If iVersion <> iDictVer Then CloseDict() : Throw New Exception("Invalid dictionary version: " & CStr(iVersion))
            iDictWordCount = .ReadInt32
            iDictWordLen = .ReadInt32

            sDictTranslation = .ReadString
            ' Tripled to match WriteOutFile, which wrote this value before its own CHCANJIE
            ' tripling.
            If sDictTranslation = "CHCANJIE" Then iDictWordLen *= 3
        End With

        If fileTran.Length = 0 Then
            tranWriter = New BinaryWriter(fileTran)
            With tranWriter
                .Write(sDictID)
                .Write(iDictVer)
            End With

            ' must close and reopen as it seems that BinaryWriter must die to write changes
            fileTran.Flush()
            fileTran.Close()
            fileTran = New FileStream(sTranFile, FileMode.OpenOrCreate)
            modGlobals.tranReader = New BinaryReader(fileTran)
        End If

        With modGlobals.tranReader
            If CStr(.ReadChars(2)) <> sDictID Then CloseDict() : Throw New Exception("Invalid translation file!")
            iVersion = .ReadInt32
            If iVersion <> iDictVer Then CloseDict() : Throw New Exception("Invalid translation version: " & CStr(iVersion))
        End With

        ' Integer division picks the middle record: 7 words give record 3. With no words
        ' ReadDictWord returns Nothing and the cached word is empty.
        iMidRecNo = iDictWordCount \ 2
        dtMid = ReadDictWord(iMidRecNo)
        If Not (dtMid Is Nothing) Then
            sMidWord = dtMid.sWord
        Else
            sMidWord = ""
        End If
    End Sub

    ''' <summary>
    ''' Setting the globals to Nothing makes LookupWord call OpenDict again. Close errors are
    ''' ignored. Nothing is done while fileDict is already Nothing.
    ''' </summary>
    Public Sub CloseDict()
        If Not (fileDict Is Nothing) Then
            Try
                If Not (fileDict Is Nothing) Then fileDict.Close()
                If Not (fileTran Is Nothing) Then fileTran.Close()

            Catch ex As Exception
                ' ignore errors when shutting down dictionary
            End Try

            fileDict = Nothing
            fileTran = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the record in the window where sWord belongs: the first key not below it, or the
    ''' window's last record when all keys are smaller. It returns 0 when a record cannot be read.
    ''' Example with keys ai, ba, ca, da, ea, query 'bb' and window 0..2: record 1 'ba' is smaller,
    ''' so the window becomes 1..2 and the loop stops. 'bb' is still above 'ba', so record 2 ('ca')
    ''' is returned.
    ''' </summary>
    Private Function DoBinarySearch(ByVal sWord As String, ByVal iBegRec As Integer, ByVal iEndRec As Integer) As Integer
    Dim iMidRec As Integer = 0
    Dim dtMid As clsDictWord = Nothing
    ' Local, so it shadows the middle word cached by OpenDict and leaves that value unchanged.
    Dim sMidWord As String = ""

        ' Pinyin keys are stored without spaces, so the query is stripped the same way. English
        ' keys keep theirs.
        If sDictTranslation = "CHPINYIN" Then sWord = sWord.Replace(" ", "")
        ' The loop only narrows the window until its ends are adjacent and never reads iEndRec;
        ' the step after it chooses between the two.
        Do While (iEndRec - iBegRec) > 1
            iMidRec = (iBegRec + iEndRec) \ 2
            dtMid = ReadDictWord(iMidRec)
            If dtMid Is Nothing Then Return 0
            sMidWord = dtMid.sWord

            If sWord = sMidWord Then
                Return iMidRec
            ElseIf sWord < sMidWord Then
                iEndRec = iMidRec
            Else
                iBegRec = iMidRec
            End If
        Loop

        dtMid = ReadDictWord(iBegRec)
        If dtMid Is Nothing Then Return 0
        sMidWord = dtMid.sWord

        If sWord > sMidWord Then iBegRec += 1
        Return iBegRec
    End Function

    ''' <summary>
    ''' Formats a value of alternating head and gloss fields separated by '||' as numbered pairs,
    ''' with each single '|' in a gloss shown as '; '. Example: 'A||x|y||B||z' gives '1. A', 'x; y',
    ''' a blank line, '2. B', 'z'. A value without '||' is returned unchanged.
    ''' </summary>
    Private Function GetPrettyTran(ByVal sTran As String) As String
        If Len(sTran) = 0 Then Return ""

        Dim iNo As Integer
        Dim iBar As Integer
        Dim sPretty As String = ""
        iNo = 1

        Do While Len(sTran) > 0
            iBar = sTran.IndexOf("||")
            If iBar < 0 Then
                sPretty &= sTran
                Return sPretty
            End If

            Dim sHead As String = sTran.Substring(0, iBar)
            sTran = sTran.Substring(iBar + 2)
            ' The head holds Pinyin for CHCANJIE ('pinyin||gloss'), the gloss for ENCHINES
            ' ('hanzi||pinyin'), and only that field gets tone spacing.
            If sDictTranslation = "CHCANJIE" Then sHead = GetPrettyPinyin(sHead)

            sPretty &= CStr(iNo) & ". " & sHead & vbCrLf
            iBar = sTran.IndexOf("||")

            If iBar < 0 Then
                Dim sGloss As String = sTran.Replace("|", "; ")

                If sDictTranslation = "ENCHINES" Then sGloss = GetPrettyPinyin(sGloss)

                sTran = ""
                sPretty &= sGloss & vbCrLf

            Else
                Dim sGloss As String = sTran.Substring(0, iBar).Replace("|", "; ")

                If sDictTranslation = "ENCHINES" Then sGloss = GetPrettyPinyin(sGloss)

                sTran = sTran.Substring(iBar + 2)
                sPretty &= sGloss & vbCrLf & vbCrLf

            End If

            iNo += 1
        Loop

        Return sPretty
    End Function

    ''' <summary>
    ''' Puts a space after every digit 1 to 5 and trims the end, so 'zhong1guo2' becomes 'zhong1
    ''' guo2'. Any such digit is treated this way, wherever it appears.
    ''' </summary>
    Private Function GetPrettyPinyin(ByVal sWord As String) As String
        Return sWord.Replace("1", "1 ").Replace("2", "2 ").Replace("3", "3 ").Replace("4", "4 ").Replace("5", "5 ").Trim()
    End Function

    ''' <summary>
    ''' Reads up to MAX_ROWS consecutive records from iStartRec, stopping at the end of the file. A
    ''' record whose displayed key repeats the previous one adds its formatted value to that entry's
    ''' alTrans, so the list can hold fewer entries than records read.
    ''' </summary>
    Public Function ReadWordList(ByVal iStartRec As Integer) As ArrayList
    Dim alWords As New ArrayList
    Dim iCount As Integer
    Dim sLast As String
    Dim dtWord As clsDictWord

        ' One seek suffices: records are contiguous, so each ReadString and ReadInt32 pair leaves
        ' dictReader at the next record.
        fileDict.Seek(GetRecOffset(iStartRec), SeekOrigin.Begin)
        iCount = CInt(GetOption("MAX_ROWS"))
        sLast = ""
        dtWord = Nothing

        Do While iCount > 0
            If fileDict.Position < fileDict.Length Then
                Dim dw As New clsDictWord
                Dim sTran As String = ""

                With dw
                    .iRecNo = iStartRec
                    .sWord = dictReader.ReadString.Trim

                    If sDictTranslation = "CHPINYIN" Then .sWord = GetPrettyPinyin(.sWord)

                    .iTranOfs = dictReader.ReadInt32
                    sTran = ReadTranslation(.iTranOfs)

                    If .sWord <> sLast Then
                        .alTrans.Add(GetPrettyTran(sTran))
                        alWords.Add(dw)
                        sLast = .sWord
                        dtWord = dw
                    ElseIf Not (dtWord Is Nothing) Then
                        dtWord.alTrans.Add(GetPrettyTran(sTran))
                    End If
                End With
            Else
                Exit Do
            End If

            iStartRec += 1
            iCount -= 1
        Loop

        Return alWords
    End Function

    ''' <summary>
    ''' Opens the dictionary on first use and lists entries from where sWord belongs, or from the
    ''' start for an empty query or dictionary. Errors are shown in a message box, and an empty list
    ''' is returned.
    ''' </summary>
    Public Function LookupWord(ByVal sWord As String) As ArrayList
        Dim alWords As New ArrayList

        Try
            If fileDict Is Nothing Then OpenDict()

            Dim iStart As Integer = 0

            ' Stripped as in DoBinarySearch before it is compared with the middle word.
            If sDictTranslation = "CHPINYIN" Then sWord = sWord.Replace(" ", "")

            If (Len(sWord) = 0) Or (iDictWordCount = 0) Then
                fileDict.Seek(GetRecOffset(0), SeekOrigin.Begin)
                iStart = 0

            ElseIf sWord = sMidWord Then
                fileDict.Seek(GetRecOffset(iMidRecNo), SeekOrigin.Begin)
                iStart = iMidRecNo

            ElseIf sWord < sMidWord Then
                ' The window ends at the middle record, which DoBinarySearch returns when sWord
                ' falls just below it.
                iStart = DoBinarySearch(sWord, 0, iMidRecNo)

            Else
                ' The middle key is smaller, so the search starts after it. Example: with 5 words
                ' the middle is record 2 and the window is 3..4.
                iStart = DoBinarySearch(sWord, iMidRecNo + 1, iDictWordCount - 1)

            End If

            alWords = ReadWordList(iStart)

        Catch ex As Exception
            MsgBox("Error looking up '" & sWord & "': " & ex.Message)
        End Try

        Return alWords
    End Function
End Module
