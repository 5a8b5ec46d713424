' Shared state for dictionary access lives here: the work folder, directory paths, open streams
' and readers, and default header values. Helpers map translation codes to labels and back, list
' the dictionary files in sDictDirectory, and build fonts from option values read through
' GetOption. Reading those options loads the modOptions table on first use.
Imports System.IO

Module modGlobals
    Public Const sWorkDirectory As String = "\My Documents\JBdictionary"
    Public sAppDirectory As String = ""
    Public sDictDirectory As String = ""

    Public fileDict As FileStream = Nothing
    Public fileTran As FileStream = Nothing
    Public dictReader As BinaryReader = Nothing
    Public tranReader As BinaryReader = Nothing

    ' Dict header
    Public sDictID() As Char = New Char() {"L"c, "F"c}
    Public iDictVer As Integer = 1
    Public iDictHeaderLen As Integer = 23
    Public sDictTranslation As String = "CHPINYIN"
    Public iDictWordCount As Integer = 0
    Public iDictWordLen As Integer = 0

    ' mid word population info
    Public sMidWord As String = ""
    Public iMidRecNo As Integer = 0

    ' registration info
    Public sRegKeyName As String = "REG_KEY"
    Public iDaysExpired As Integer = 0

    ''' <summary>
    ''' A code that is not listed is returned unchanged, so it still appears under its own name.
    ''' </summary>
    Public Function GetTranslationDesc(ByVal sTranName As String) As String
        Select Case sTranName
            Case "CHPINYIN"
                Return "Pinyin - English"
            Case "CHCANJIE"
                Return "Hanzi - English"
            Case "ENCHINES"
                Return "English - Chinese"
            Case Else
                Return sTranName
        End Select
    End Function

    ''' <summary>
    ''' A label that is not listed falls back to CHPINYIN instead of passing through, so this is not
    ''' a full inverse of GetTranslationDesc.
    ''' </summary>
    Public Function GetTranslationName(ByVal sTranDesc As String) As String
        Select Case sTranDesc
            Case "Pinyin - English"
                Return "CHPINYIN"
            Case "Hanzi - English"
                Return "CHCANJIE"
            Case "English - Chinese"
                Return "ENCHINES"
            Case Else
                Return "CHPINYIN"
        End Select
    End Function

    Public Function GetAvlDictFiles() As ArrayList
        Dim avd As New ArrayList
        Try
            Dim sDictFiles() As String = Directory.GetFiles(sDictDirectory, "*.dict")
            For Each sFile As String In sDictFiles
                ' The directory and its separator are cut from the front, and ".dict" is cut from
                ' the end. With sDictDirectory "\D" and file "\D\abc.dict" (11 chars), start is 3
                ' and length is 11-2-6=3, which gives "ABC". This relies on GetFiles returning
                ' paths that begin with sDictDirectory exactly.
                Dim sDict As String = sFile.Substring(sDictDirectory.Length + 1, sFile.Length - sDictDirectory.Length - 6).ToUpper
                avd.Add(sDict)
            Next
        Catch ex As Exception
            MsgBox("Error getting available dictionaries: " & ex.Message)
        End Try
        avd.Sort()
        Return avd
    End Function

    Public Function GetChosenFont(ByVal bCjFont As Boolean) As Font
        Dim sFontName As String = ""
        Dim sngFontSize As Single = 0

        ' When a key is missing, GetOption stores the default, so the first call seeds the table.
        ' The size text is converted to Single implicitly.
        If bCjFont Then
            sFontName = GetOption("FONT_NAME_CJ", "Tahoma")
            sngFontSize = GetOption("FONT_SIZE_CJ", "12")
        Else
            sFontName = GetOption("FONT_NAME", "Tahoma")
            sngFontSize = GetOption("FONT_SIZE", "12")
        End If

        Return New Font(sFontName, sngFontSize, FontStyle.Regular)
    End Function

End Module
