' Application options are kept as name/value strings in htOptions. The table is filled lazily from
' config.xml in the work folder, or with built-in defaults, and SaveConfig writes it back as a
' whole. Setting an empty value removes an entry, which matches how loading and saving both skip
' empty values. The registration key is stored after passing through ObfRegKey and is passed
' through it again before IsRKOk checks it. Because that step is an XOR, one function serves both
' directions.
Imports System.Xml

Module modOptions

    Public htOptions As New Hashtable

    Public Function GetOption(ByVal sName As String) As String
        ' An empty table means "not loaded". If config.xml yields no usable options, the table
        ' stays empty and the file is read again on every call.
        If htOptions.Count = 0 Then LoadConfig()
        If htOptions.ContainsKey(sName) Then
            Return CStr(htOptions(sName))
        Else
            Return ""
        End If
    End Function

    Public Function GetOption(ByVal sName As String, ByVal sDefault As String) As String
        If htOptions.Count = 0 Then LoadConfig()
        If htOptions.ContainsKey(sName) Then
            Return CStr(htOptions(sName))
        Else
            ' Storing the default lets a later SaveConfig write it out. An empty default stores
            ' nothing.
            SetOption(sName, sDefault)
            Return sDefault
        End If
    End Function

    Public Sub SetOption(ByVal sName As String, ByVal sValue As String)
        If htOptions.ContainsKey(sName) Then
            ' An empty value deletes the entry rather than keeping a blank one.
            If htOptions(sName) <> sValue Then
                If Len(sValue) > 0 Then
                    htOptions(sName) = sValue
                Else
                    htOptions.Remove(sName)
                End If
            End If
        Else
            If Len(sValue) > 0 Then htOptions.Add(sName, sValue)
        End If
    End Sub

    Public Function GetIntOption(ByVal sName As String) As Integer
        Dim s As String = GetOption(sName)
        If Len(s) > 0 Then
            ' A missing option reads as 0. Text that is not a number makes CInt throw.
            Return CInt(s)
        Else
            Return 0
        End If
    End Function

    Public Sub LoadConfig()
        If htOptions.Count > 0 Then Exit Sub
        Dim reader As XmlTextReader = Nothing
        Try
            If Not IO.File.Exists(sWorkDirectory & "\config.xml") Then
                ' Without a file, the defaults live only in memory. The empty registration entry
                ' keeps the count above zero, but SaveConfig never writes it.
                With htOptions
                    .Item("VERSION") = "1"
                    .Item("MAX_ROWS") = "20"
                    .Item("CUR_TRANS") = "CHPINYIN"
                    .Item(sRegKeyName) = ""

                    .Item("FONT_NAME") = "Tahoma"
                    .Item("FONT_SIZE") = "12"

                    .Item("FONT_NAME_CJ") = "Tahoma"
                    .Item("FONT_SIZE_CJ") = "12"
                End With
                Exit Sub
            End If

            reader = New XmlTextReader(sWorkDirectory & "\config.xml")
            Dim sName, sValue As String
            Do While Not reader.EOF
                If reader.Read = False Then Exit Do
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    If reader.Name = "option" Then
                        sName = reader.GetAttribute("name")
                        sValue = reader.GetAttribute("value")
                        ' Options with a missing or empty attribute are ignored. A later option
                        ' with the same name overwrites an earlier one.
                        If Len(sName) > 0 And Len(sValue) > 0 Then
                            htOptions(sName) = sValue
                        End If
                    End If
                End If
            Loop
            reader.Close()
        Catch err As Exception
            ' A file that fails to parse is closed too, so SaveConfig can overwrite it.
            If Not (reader Is Nothing) Then reader.Close()
            MsgBox("Error loading config: " & err.Message)
        End Try
    End Sub

    Public Sub SaveConfig()
        Try
            Dim xml As New XmlDocument
            Dim sXml As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & "<config> " & vbCrLf
            Dim sName, sValue As String
            For Each sName In htOptions.Keys
                sValue = CStr(htOptions(sName))
                If Len(sName) > 0 And Len(sValue) > 0 Then
                    sXml &= "  <option name=""" & EscapeAttr(sName) & """ value=""" & EscapeAttr(sValue) & """/>"
                End If
            Next
            sXml &= "</config>"
            ' The built text is parsed before Save, so malformed output raises an error and the
            ' existing file is left untouched.
            xml.LoadXml(sXml)
            xml.Save(sWorkDirectory & "\config.xml")

        Catch err As Exception
            MsgBox("Error saving config: " & err.Message)
        End Try
    End Sub

    Private Function EscapeAttr(ByVal s As String) As String
        ' Ampersands are replaced first so that the entities added by the later replacements are
        ' not escaped again.
        Return s.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;")
    End Function

    Public Function IsRKOk(ByVal rpn() As Byte) As Boolean
        ' This reads the table without calling LoadConfig, so options must already be loaded. A
        ' missing entry gives Nothing, which becomes an empty string.
        Dim sRegKey As String = CStr(htOptions(sRegKeyName))
        If sRegKey Is Nothing Then sRegKey = ""
        sRegKey = ObfRegKey(sRegKey)
        Return InTheHand.Registration.Check(rpn, sRegKey)
    End Function

    Public Function SetRegKey(ByVal sKey As String)
        htOptions(sRegKeyName) = ObfRegKey(sKey)
        SaveConfig()
    End Function

    Private Function ObfRegKey(ByVal sKey As String) As String
        Try
            If Len(sKey) = 0 Then
                Return ""
            Else
                Dim device As New InTheHand.Device
                ' Dashes are removed and the ID is cut to at most 10 characters, giving up to 5
                ' bytes from hex pairs. A pair that is not hex leaves its byte at 0.
                Dim sID As String = device.ID
                If Len(sID) = 0 Then
                    sID = "0000000000"
                Else
                    sID = sID.Replace("-", "")
                    If Len(sID) > 10 Then sID = sID.Substring(0, 10)
                End If

                Dim iLen As Integer = Len(sID) \ 2
                Dim ids(iLen - 1) As Byte
                Dim sSeg As String
                For i As Integer = 0 To iLen - 1
                    Try
                        sSeg = sID.Substring(2 * i, 2)
                        ids(i) = CByte(CInt("&H" & sSeg))
                    Catch ex As Exception
                    End Try
                Next

                Dim iEnc(Len(sKey) - 1) As Integer
                For i As Integer = 0 To Len(sKey) - 1
                    Dim j As Integer = i Mod iLen
                    ' VB evaluates And before Xor, so each character is XORed with the low five
                    ' bits of a device byte, and the bytes repeat in a cycle. For example, 'A'
                    ' (65) with byte &H3C uses 28, giving 93. Running the step twice restores the
                    ' text.
                    iEnc(i) = Asc(sKey(i)) Xor ids(j) And &H1F
                Next

                Dim sbNew As New System.Text.StringBuilder
                For i As Integer = 0 To Len(sKey) - 1
                    sbNew.Append(Chr(iEnc(i)))
                Next

                sKey = sbNew.ToString
            End If
        Catch ex As Exception
        End Try
        ' Any failure returns the key as it stood. This includes an ID shorter than two
        ' characters, where i Mod 0 throws.
        Return sKey

    End Function
End Module
