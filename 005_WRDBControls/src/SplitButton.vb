''' <summary>
''' A Button with a drop-down arrow at its right: clicking the arrow drops SplitMenuStrip (or SplitMenu)
''' below the button, clicking the body raises Click.
''' </summary>
Public Class SplitButton
    Inherits Button

    Private Const ArrowWidth As Integer = 16
    ''' <summary>
    ''' Set when a left press lands on the arrow, so that the matching mouse-up skips the base
    ''' button handling that the press also skipped.
    ''' </summary>
    Private ArrowDown As Boolean

    Public Property SplitMenu As ContextMenu
    Public Property SplitMenuStrip As ContextMenuStrip

    Private ReadOnly Property HasMenu As Boolean
        Get
            Return SplitMenu IsNot Nothing OrElse SplitMenuStrip IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' True only when a menu is attached and x falls in the rightmost ArrowWidth pixels; on a
    ''' 100-wide button that is x from 84 to 99.
    ''' </summary>
    Private Function InArrow(ByVal x As Integer) As Boolean
        Return HasMenu AndAlso x >= Width - ArrowWidth
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left AndAlso InArrow(e.X) Then
            ArrowDown = True
            ShowMenu()
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        If ArrowDown Then
            ArrowDown = False
        Else
            MyBase.OnMouseUp(e)
        End If
    End Sub

    ''' <summary>
    ''' Drops the menu at the button's bottom-left corner; SplitMenuStrip is used when both menus
    ''' are set.
    ''' </summary>
    Private Sub ShowMenu()
        Dim pt As New Point(0, Height)
        If SplitMenuStrip IsNot Nothing Then
            SplitMenuStrip.Show(Me, pt)
        Else
            SplitMenu.Show(Me, pt)
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)
        If Not HasMenu Then Exit Sub
        ' Draws a divider at the arrow zone's left edge, then a small downward triangle around
        ' x+8, grey when the button is disabled.
        Dim x As Integer = Width - ArrowWidth
        Dim cy As Integer = Height \ 2
        pevent.Graphics.DrawLine(SystemPens.ControlDark, x, 4, x, Height - 5)
        Dim b As Brush = IIf(Enabled, SystemBrushes.ControlText, SystemBrushes.GrayText)
        pevent.Graphics.FillPolygon(b, New Point() {New Point(x + 4, cy - 2), New Point(x + 12, cy - 2), New Point(x + 8, cy + 2)})
    End Sub
End Class
