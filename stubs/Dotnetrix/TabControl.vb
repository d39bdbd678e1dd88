' Stand-in for Dotnetrix.Controls.TabControl (a third-party tab control that can't be had here).
' The graph program uses only what the Windows Forms TabControl has (Alignment, HotTrack, Multiline,
' SelectedIndex, Resize), so it is that control under the name the designers use.
Namespace Dotnetrix.Controls

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl
    End Class

End Namespace
