''' <summary>
''' A ToolStrip that, with ClickThrough, answers the mouse-activate message with "activate" (not "activate and
''' eat"), so the click that activates its window also presses the item.
''' </summary>
Public Class ToolStripEx
    Inherits ToolStrip

    Friend Const WM_MOUSEACTIVATE As Integer = &H21
    Friend Const MA_ACTIVATE As Integer = 1

    Public Property ClickThrough As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If ClickThrough AndAlso m.Msg = WM_MOUSEACTIVATE Then m.Result = New IntPtr(MA_ACTIVATE)
    End Sub
End Class

''' <summary>A MenuStrip with ClickThrough, as ToolStripEx.</summary>
Public Class MenuStripEx
    Inherits MenuStrip

    Public Property ClickThrough As Boolean = False

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If ClickThrough AndAlso m.Msg = ToolStripEx.WM_MOUSEACTIVATE Then m.Result = New IntPtr(ToolStripEx.MA_ACTIVATE)
    End Sub
End Class
