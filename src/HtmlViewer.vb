''' <summary>
''' Windows Forms control holding a native handle, initially zero, and a border style, initially
''' fixed single.
''' </summary>
Public Class HtmlViewer
    Inherits System.Windows.Forms.Control

    Private m_handle As IntPtr = IntPtr.Zero
    Private m_border As System.Windows.Forms.BorderStyle = BorderStyle.FixedSingle

    Public Sub New()
        MyBase.New()

    End Sub ' New
End Class
