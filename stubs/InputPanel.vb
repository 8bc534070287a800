' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Windows CE device's soft keyboard, which
' can't be had off the device. It shows no keyboard; it only holds Enabled, the one member the
' program sets.
Namespace Global.Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class
End Namespace
