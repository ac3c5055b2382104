' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Pocket PC's on-screen keyboard, which is
' part of the device's own framework and can't be had on the desktop. A desktop keyboard needs
' nothing, so it only keeps the Enabled flag that frmMain sets.
Namespace Global.Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class
End Namespace
