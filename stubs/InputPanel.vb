' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the handheld's soft keyboard. This machine
' has a real keyboard, so the panel only keeps its Enabled state.

Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class

End Namespace
