' Provides small platform helpers: a string comparer, font enumeration through a native font-list
' library, a word record, local-memory helpers, and Unicode clipboard text access through
' coredll.dll. Clipboard writes rely on clsCore to place the string in zero-initialized local
' memory, and that handle is then given to the clipboard. Font enumeration refills the shared
' alAvlFonts list in place and returns that same object.
Option Strict On
Option Explicit On 

Imports System
Imports System.Collections
Imports System.Runtime.InteropServices

Public Class clsStrComparer
    Implements IComparer

    ' Compares two strings. For use with ArrayList.Sort
    Public Overridable Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim sLeft As String
        Dim sRight As String

        sLeft = CStr(x)
        sRight = CStr(y)

        If (StrComp(sLeft, sRight) < 0) Then
            Return -1
        ElseIf (StrComp(sLeft, sRight) > 0) Then
            Return 1
        End If

        Return 0

    End Function

End Class

Public Class clsFonts
    <DllImport("fontlist.dll")> _
    Public Shared Function FontList_Create() As IntPtr
    End Function
    <DllImport("fontlist.dll")> _
    Public Shared Function FontList_GetCount(ByVal hFontList As IntPtr) As Integer
    End Function
    <DllImport("fontlist.dll")> _
    Public Shared Function FontList_GetFace(ByVal hFontList As IntPtr, ByVal iFace As Integer) As IntPtr
    End Function
    <DllImport("fontlist.dll")> _
    Public Shared Function FontList_Destroy(ByVal hFontList As IntPtr) As Integer
    End Function

    Public Shared alAvlFonts As ArrayList = New ArrayList()

    Public Shared Function EnumerateAvlFonts() As ArrayList
        Try
            Dim sDllPath As String
            Dim iCount As Integer
            Dim iFace As Integer
            Dim hFontList As IntPtr
            Dim hFace As IntPtr
            Dim sFaceName As String

            ' Clears and refills the one shared list, seeding a single default face so callers
            ' still get a non-empty list when the native library is absent or fails.
            With alAvlFonts
                .Clear()
                .Add("Tahoma") ' a reasonable default for US English
            End With

            ' The library file is looked for in the application directory before any native call,
            ' so a missing DLL returns the default without reaching the imports.
            sDllPath = sAppDirectory & "\FontList.dll"
            If (IO.File.Exists(sDllPath) = False) Then
                Return alAvlFonts
            End If

            hFontList = FontList_Create()
            If (hFontList.Equals(IntPtr.Zero)) Then
                ' The list still holds the Tahoma default.
                Return alAvlFonts
            End If

            ' The default is dropped only once a valid native handle exists; a native count of
            ' zero leaves the returned list empty.
            alAvlFonts.Clear()
            iCount = FontList_GetCount(hFontList)
            For iFace = 0 To iCount - 1
                hFace = FontList_GetFace(hFontList, iFace)
                ' Each face pointer is read as a null-terminated UTF-16 string and copied into a
                ' managed string before the native list is destroyed.
                sFaceName = Marshal.PtrToStringUni(hFace)
                alAvlFonts.Add(sFaceName)
            Next
            FontList_Destroy(hFontList)

            alAvlFonts.Sort()

        Catch e As Exception
            MsgBox("Error enumerating fonts: " & e.Message)
        End Try

        Return alAvlFonts

    End Function

End Class

Public Class clsDictWord
    Public iRecNo As Integer
    Public sWord As String
    Public iTranOfs As Integer

    Public alTrans As ArrayList = New ArrayList()
End Class

Public Class clsCore
    Private Declare Function LocalAlloc Lib "coredll.dll" (ByVal uFlags As Integer, ByVal Bytes As Integer) As IntPtr
    Private Declare Function LocalFree Lib "coredll.dll" (ByVal hMem As IntPtr) As IntPtr

    Const LMEM_FIXED As Integer = 0
    Const LMEM_ZEROINIT As Integer = &H40
    ''' <summary>
    ''' Combines zero-fill with fixed allocation (&amp;H40 + 0), so LocalAlloc returns a directly
    ''' usable pointer whose bytes all start at zero.
    ''' </summary>
    Const LPTR As Integer = (LMEM_ZEROINIT + LMEM_FIXED)

    ' Allocate local memory and return handle to memory
    Public Shared Function AllocHLocal(ByVal iBytes As Integer) As IntPtr
        Return LocalAlloc(LPTR, iBytes)
    End Function

    ' Free local memory using passed in memory handle
    Public Shared Sub FreeHLocal(ByVal hMem As IntPtr)
        ' A zero handle is ignored, so the result of a failed allocation can be passed without
        ' checking.
        If (hMem.Equals(IntPtr.Zero)) Then
            Return
        End If

        LocalFree(hMem)
    End Sub


    Public Shared Function StringToHGlobalUni(ByVal s As String) As IntPtr
        Dim iLen As Integer
        Dim hMem As IntPtr


        If (s Is Nothing) Then
            Return IntPtr.Zero
        End If

        ' One extra character is reserved for the terminator: "abc" gives (3 + 1) * 2 = 8 bytes,
        ' GetBytes writes 6, and the last 2 stay zero from the zero-initialized block. An empty
        ' string yields 2 zero bytes; Nothing returns zero above.
        iLen = (s.Length + 1) * 2   ' 2 bytes per char in Unicode
        hMem = LocalAlloc(LPTR, iLen)
        If Not (hMem.Equals(IntPtr.Zero)) Then
            Dim aBytes As Byte() = System.Text.UnicodeEncoding.Unicode.GetBytes(s)
            Marshal.Copy(aBytes, 0, hMem, aBytes.Length)
        End If

        Return hMem
    End Function

End Class

#Region "Win32 API Interface"

Public Class clsClipboard

    ' Win32 API functions
    Private Declare Function OpenClipboard Lib "coredll.dll" (ByVal hWndNewOwner As IntPtr) As Integer
    Private Declare Function CloseClipboard Lib "coredll.dll" () As Integer
    Private Declare Function EmptyClipboard Lib "coredll.dll" () As Integer
    Private Declare Function IsClipboardFormatAvailable Lib "coredll.dll" (ByVal uFormat As ClipboardFormats) As Integer
    Private Declare Function GetClipboardData Lib "coredll.dll" (ByVal uFormat As ClipboardFormats) As IntPtr
    Private Declare Function SetClipboardData Lib "coredll.dll" (ByVal uFormat As ClipboardFormats, ByVal hMem As IntPtr) As IntPtr
    Private Declare Function CountClipboardFormats Lib "coredll.dll" () As Integer
    Private Declare Function EnumClipboardFormats Lib "coredll.dll" (ByVal uFormat As ClipboardFormats) As ClipboardFormats

    Private Enum ClipboardFormats As Integer
        Text = 1
        Bitmap = 2
        SymbolicLink = 4
        Dif = 5
        Tiff = 6
        OemText = 7
        Dib = 8
        Palette = 9
        PenData = 10
        Riff = 11
        WaveAudio = 12
        UnicodeText = 13
    End Enum

    ''' <summary>
    ''' Order is open without an owner window, copy the text to local memory, empty, then hand over
    ''' the handle; each failure path frees the memory it still owns and closes the clipboard before
    ''' returning False.
    ''' </summary>
    Public Shared Function SetClipboardText(ByVal text As String) As Boolean
        Dim iRet As Integer = 0
        Dim hMem As IntPtr = IntPtr.Zero

        iRet = OpenClipboard(IntPtr.Zero)
        If iRet = 0 Then
            Return False
        End If

        hMem = clsCore.StringToHGlobalUni(text)
        If hMem.Equals(IntPtr.Zero) Then
            CloseClipboard()
            Return False
        End If

        iRet = EmptyClipboard()
        If iRet = 0 Then
            clsCore.FreeHLocal(hMem)
            CloseClipboard()
            Return False
        End If

        ' On success the clipboard owns hMem, so it is freed only when this call fails.
        If (SetClipboardData(ClipboardFormats.UnicodeText, hMem).Equals(IntPtr.Zero)) Then
            clsCore.FreeHLocal(hMem)
            CloseClipboard()
            Return False
        End If

        ' A failed close returns False even though the data was already set.
        iRet = CloseClipboard()
        If (iRet = 0) Then
            Return False
        End If

        Return True
    End Function

    Public Shared Function IsClipboardTextAvailable() As Boolean
        Dim iRet As Integer

        iRet = IsClipboardFormatAvailable(ClipboardFormats.UnicodeText)
        If (iRet <> 0) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing when no Unicode text is available, opening fails, no handle comes back, or
    ''' closing fails.
    ''' </summary>
    Public Shared Function GetClipboardText() As String
        Dim iRet As Integer
        Dim hMem As IntPtr
        Dim sRet As String


        iRet = IsClipboardFormatAvailable(ClipboardFormats.UnicodeText)
        If (iRet = 0) Then
            Return Nothing
        End If

        iRet = OpenClipboard(IntPtr.Zero)
        If (iRet = 0) Then
            Return Nothing
        End If

        hMem = GetClipboardData(ClipboardFormats.UnicodeText)
        If (hMem.Equals(IntPtr.Zero)) Then
            CloseClipboard()
            Return Nothing
        End If


        ' The text is copied before closing because the clipboard's handle is valid only while the
        ' clipboard is open and is not freed here.
        sRet = Marshal.PtrToStringUni(hMem)
        iRet = CloseClipboard()

        If (iRet = 0) Then
            Return Nothing
        End If

        Return sRet
    End Function
End Class
#End Region 'Win32 API Interface
