''' <summary>
''' A ToolStrip that, with ClickThrough, acts on the click that also activates its window, instead of the
''' first click only activating the window.
''' </summary>
Public Class ToolStripEx
    Inherits ToolStrip

    Friend Const WM_MOUSEACTIVATE As Integer = &H21
    Friend Const MA_ACTIVATE As Integer = 1
    Friend Const MA_ACTIVATEANDEAT As Integer = 2

    Public Property ClickThrough As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If ClickThrough AndAlso m.Msg = WM_MOUSEACTIVATE AndAlso m.Result = New IntPtr(MA_ACTIVATEANDEAT) Then m.Result = New IntPtr(MA_ACTIVATE)
    End Sub
End Class

''' <summary>A MenuStrip with ClickThrough, as ToolStripEx.</summary>
Public Class MenuStripEx
    Inherits MenuStrip

    Public Property ClickThrough As Boolean = False

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If ClickThrough AndAlso m.Msg = ToolStripEx.WM_MOUSEACTIVATE AndAlso m.Result = New IntPtr(ToolStripEx.MA_ACTIVATEANDEAT) Then m.Result = New IntPtr(ToolStripEx.MA_ACTIVATE)
    End Sub
End Class
