Imports System.Reflection
Imports System.Text

<Assembly: Timeout(30000)>

''' <summary>
''' Shared set-up: fresh documents and config folders, CEDICT files, a started main window, and
''' the answering of the modal windows (message boxes, dialogs) that the program opens.
''' </summary>
Module Harness
    Public Const DocDir As String = "\My Documents\SyveNia"

    ''' <summary>hao3, hao4, ni3 hao3, pao3, shui3, xue2 sheng5, zhong1 guo2, zhong1 wen2.</summary>
    Public ReadOnly Sample As String = String.Join(vbLf, New String() {
        "# CEDICT",
        "好 好 [hao3] /good/well/",
        "好 好 [hao3] /(after a verb) properly/",
        "好 好 [hao4] /to be fond of/",
        "你好 你好 [ni3 hao3] /hello; hi/",
        "跑 跑 [pao3] /to run (fast), quickly/",
        "水 水 [shui3] /water/",
        "學生 学生 [xue2 sheng5] /a student/",
        "中國 中国 [zhong1 guo2] /China/",
        "中文 中文 [zhong1 wen2] /the Chinese language/"})

    Private Declare Function OpenClipboard Lib "coredll.dll" (ByVal hWndNewOwner As IntPtr) As Integer
    Private Declare Function EmptyClipboard Lib "coredll.dll" () As Integer
    Private Declare Function CloseClipboard Lib "coredll.dll" () As Integer

    Public Messages As New List(Of String)
    Private Answered As New List(Of Form)

    Public Sub Reset()
        CloseDict()
        htOptions.Clear()
        sDictTranslation = "CHPINYIN"
        iDaysExpired = 0
        sDictDirectory = DocDir
        For Each sDir As String In New String() {DocDir, sWorkDirectory}
            If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
            Directory.CreateDirectory(sDir)
        Next
        LoadConfig()
        OpenClipboard(IntPtr.Zero)
        EmptyClipboard()
        CloseClipboard()
        Messages.Clear()
    End Sub

    Public Function WriteCedict(ByVal sText As String) As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "lanrenex-cedict")
        Directory.CreateDirectory(sDir)
        Dim sFile As String = Path.Combine(sDir, "cedict.u8")
        File.WriteAllText(sFile, sText, New UTF8Encoding(False))
        Return sFile
    End Function

    ''' <summary>Imports sText into the dictionary of sTrans, as frmImportDict does.</summary>
    Public Function Import(ByVal sTrans As String, ByVal sText As String) As Boolean
        CloseDict()
        sDictTranslation = sTrans
        SetOption("CUR_TRANS", sTrans)
        Dim lbl As New Label
        Dim bOk As Boolean = Answering(Function() CreateDictFile(WriteCedict(sText), Nothing, lbl))
        OpenDict()
        Return bOk
    End Function

    ''' <summary>Starts the program's main window, answering what it opens on the way.</summary>
    Public Function StartMain(Optional ByVal onDialog As Action(Of Form) = Nothing) As frmMain
        Dim frm As New frmMain
        Press(AddressOf frm.Show, onDialog)
        Return frm
    End Function

    ''' <summary>
    ''' Runs work while a timer answers each modal window it opens: a message box is recorded in
    ''' Messages, any other window is handed to onDialog and, if still open, recorded by its title.
    ''' </summary>
    Public Function Answering(Of T)(ByVal work As Func(Of T), Optional ByVal onDialog As Action(Of Form) = Nothing) As T
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In New ArrayList(Application.OpenForms)
                                     If Not frm.Modal OrElse Not frm.Visible OrElse Answered.Contains(frm) Then Continue For
                                     Answered.Add(frm)
                                     Dim fText As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                     If fText IsNot Nothing Then
                                         Messages.Add(CStr(fText.GetValue(frm)))
                                     Else
                                         Messages.Add(frm.Text)
                                         Try
                                             If onDialog IsNot Nothing Then onDialog(frm)
                                         Catch ex As Exception
                                             ' A timer whose tick throws never ticks again under Mono.
                                             Messages.Add(ex.ToString())
                                         End Try
                                     End If
                                     If Not frm.IsDisposed AndAlso frm.Visible Then frm.Close()
                                 Next
                             End Sub
        tmr.Start()
        Try
            Return work()
        Finally
            tmr.Stop()
            tmr.Dispose()
        End Try
    End Function

    Public Sub Press(ByVal work As Action, Optional ByVal onDialog As Action(Of Form) = Nothing)
        Answering(Function()
                      work()
                      Return True
                  End Function, onDialog)
    End Sub

    ''' <summary>Raises a control's event as the keyboard or a tap does, e.g. "OnKeyPress".</summary>
    Public Sub Raise(ByVal ctl As Object, ByVal sOnEvent As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(sOnEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {e})
    End Sub

    ''' <summary>Pumps the message loop for the given time, so the program's timers tick.</summary>
    Public Sub Wait(ByVal iMs As Integer)
        Dim dtEnd As Date = Date.Now.AddMilliseconds(iMs)
        Do While Date.Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Function ListedWords(ByVal frm As frmMain) As List(Of String)
        Dim al As New List(Of String)
        For Each it As ListViewItem In frm.lstFound.Items
            al.Add(it.Text)
        Next
        Return al
    End Function
End Module

''' <summary>Each test starts from fresh folders and leaves no window open.</summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public MustInherit Class ProgramFixture

    <SetUp>
    Public Sub SetUp()
        Reset()
    End Sub

    <TearDown>
    Public Sub TearDown()
        For Each frm As Form In New ArrayList(Application.OpenForms)
            frm.Close()
        Next
        CloseDict()
    End Sub
End Class
