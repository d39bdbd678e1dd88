Imports System.Reflection
Imports WRDB.Controls
Imports Xunit

Public Class ControlsTests

    ''' <summary>
    ''' Calls a protected On... method through reflection, so the control reacts as if Windows Forms
    ''' had raised the event. GetMethod on the runtime type also finds protected methods the control
    ''' inherits. A misspelt name makes GetMethod return Nothing, and Invoke then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Sub Raise(ByVal ctl As Control, ByVal method As String, ByVal e As EventArgs)
        ctl.GetType.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {e})
    End Sub

    <Fact>
    Public Sub SplitterCollapsesAndExpands()
        ' The form is shown before the splitter distances are set, so the docked splitter already
        ' has its full 500 by 300 size.
        Using frm As New Form With {.Width = 500, .Height = 300}
            Dim sp As New CollapsibleSplitter With {.Dock = DockStyle.Fill, .FixedPanel = FixedPanel.Panel1}
            frm.Controls.Add(sp)
            frm.Show()
            ' The expanded distance is what the splitter returns to: the second ToggleState below
            ' brings SplitterDistance back from 0 to 150.
            sp.ExpandedDistance = 150
            sp.ToggleState()
            Assert.True(sp.IsCollapsed)
            Assert.Equal(0, sp.SplitterDistance)
            sp.ToggleState()
            Assert.False(sp.IsCollapsed)
            Assert.Equal(150, sp.SplitterDistance)
            sp.UseAnimations = True
            sp.AnimationDelay = 10
            sp.AnimationStep = 40
            ' With animations on, ToggleState returns before the collapse is done. The assertions
            ' therefore poll WaitFor rather than checking at once.
            sp.ToggleState()
            Assert.False(sp.IsCollapsed)            ' on its way
            Assert.True(WaitFor(Function() sp.IsCollapsed, 5), "collapse " & sp.SplitterDistance)
            ' The predicate never holds, so the whole wait passes and any pending animation step
            ' runs before the click.
            WaitFor(Function() False, 1)            ' the last animation step
            ' Collapsed, a click anywhere on the splitter expands it again.
            Raise(sp, "OnClick", EventArgs.Empty)
            Assert.True(WaitFor(Function() sp.SplitterDistance = 150, 5), "expand " & sp.SplitterDistance)
        End Using
    End Sub

    <Fact>
    Public Sub SplitButtonArrowDropsMenuBodyClicks()
        Using frm As New Form, mnu As New ContextMenuStrip
            mnu.Items.Add("Add from file")
            Dim btn As New SplitButton With {.Text = "Add", .Width = 100, .Height = 24, .SplitMenuStrip = mnu}
            frm.Controls.Add(btn)
            frm.Show()
            Dim clicks As Integer = 0
            AddHandler btn.Click, Sub(s, e) clicks += 1
            ' X = 92 on a 100-wide button is at its right end. A press and release there open
            ' SplitMenuStrip and raise no Click.
            Raise(btn, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 92, 10, 0))
            Raise(btn, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 92, 10, 0))
            Assert.True(mnu.Visible)
            Assert.Equal(0, clicks)
            mnu.Close()
            ' A click on the body counts once and leaves the menu closed.
            btn.PerformClick()
            Assert.Equal(1, clicks)
            Assert.False(mnu.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ClickThroughAnswersActivate()
        ' Windows sends this message when a click lands on an inactive window. A result of 1
        ' (MA_ACTIVATE) activates the window and passes the click on.
        Const WM_MOUSEACTIVATE As Integer = &H21
        ' The same checks run for both strip types. Each strip is added to its own form, which
        ' disposes it.
        For Each strip As ToolStrip In New ToolStrip() {New ToolStripEx, New MenuStripEx}
            Using frm As New Form
                frm.Controls.Add(strip)
                frm.Show()
                Dim wndProc As MethodInfo = strip.GetType.GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' The Message is passed in an Object array because WndProc takes it ByRef. Invoke
                ' copies the changed Result back into args(0), where the assertion reads it.
                Dim args As Object() = {Message.Create(strip.Handle, WM_MOUSEACTIVATE, frm.Handle, IntPtr.Zero)}
                wndProc.Invoke(strip, args)
                Assert.NotEqual(New IntPtr(1), CType(args(0), Message).Result)
                ' CallByName sets the property late-bound, so one loop serves both strip types.
                CallByName(strip, "ClickThrough", CallType.Let, True)
                ' A fresh Message is used, so the result from the first call cannot carry over.
                args = {Message.Create(strip.Handle, WM_MOUSEACTIVATE, frm.Handle, IntPtr.Zero)}
                wndProc.Invoke(strip, args)
                Assert.Equal(New IntPtr(1), CType(args(0), Message).Result)
            End Using
        Next
    End Sub
End Class
