Public Class CollapsibleSplitter
    Inherits SplitContainer

#Region " vars"

    'hotTrack
    Dim hot As Boolean
    ''' <summary>
    ''' Highlight blended over Window at alpha 70, about 27 percent highlight.
    ''' </summary>
    Dim hotColor As Color = CalculateColor(SystemColors.Highlight, SystemColors.Window, 70)
    Dim rectBar As Rectangle
    'visual style
    Dim m_visualStyle As VisualStyles
    'expand distance
    Dim m_ExpandedDistance As Integer
    'to keep initial minimum size
    Dim m_MinSize As Integer
    'animation timer
    Dim WithEvents animationTimer As New System.Windows.Forms.Timer
    'tooltip
    Private WithEvents toolTip1 As New ToolTip
    Dim currentState As SplitterState
    'amomation Delay
    Private m_animationDelay As Integer = 20
    'amimation step
    Private m_animationStep As Integer = 20
    Private m_useAnimations As Boolean
#End Region

    Public Sub New()
        ' In the designer the state is left unset, since the distance there is not yet final.
        If modCommon.IsDesignMode(Me) Then Exit Sub
        If IsCollapsed Then
            currentState = SplitterState.Collapsed
        Else
            currentState = SplitterState.Expanded
        End If
    End Sub

#Region "helping functions"
    'get collapsed distance
    Private Function CollapsedDistance() As Integer
        ' Panel1 fixed collapses to the left or top edge at 0; otherwise the splitter goes to the
        ' far edge; for example, Width 400 and SplitterWidth 4 give 396.
        Return IIf(Me.FixedPanel = System.Windows.Forms.FixedPanel.Panel1, 0, IIf(Me.Orientation = Orientation.Horizontal, Me.Height, Me.Width) - Me.SplitterWidth)
    End Function
    'toggle bar
    Private Sub ToggleSplitter()
        ' A toggle during an animation is dropped, so the timer never runs two directions at once.
        If currentState = SplitterState.Collapsing Or currentState = SplitterState.Expanding Then Exit Sub
        If Not Me.IsCollapsed Then
            'if panel 1 is invisible then set the minsize of panel 2 to 0 else set the minsize of panel 1 to 0
            If CollapsedDistance() = 0 Then
                ' SplitContainer keeps the splitter at least the panel's min size from its edge,
                ' so the min size is saved and zeroed before the distance can reach the collapsed
                ' edge.
                m_MinSize = Me.Panel1MinSize
                Me.Panel1MinSize = 0
            Else
                m_MinSize = Me.Panel2MinSize
                Me.Panel2MinSize = 0
            End If
            'set the state to gradual collapsing if animations enabled else set state to collapsed with no animation needed by setting the Distance
            If m_useAnimations Then
                currentState = SplitterState.Collapsing
                Me.animationTimer.Enabled = True
            Else
                currentState = SplitterState.Collapsed
                Me.SplitterDistance = CollapsedDistance()
                toolTip1.SetToolTip(Me, "Click to expand")
                ' Lets the form repaint at the new position before Refresh runs.
                System.Windows.Forms.Application.DoEvents()
            End If
        Else
            'set the state to gradual expanding if animations enabled else set state to expanded with the SplitterDistance changed for no animation 
            If CollapsedDistance() = 0 Then
                ' The saved min size is put back before the splitter leaves the edge; m_MinSize
                ' holds one value and is overwritten on each collapse.
                Me.Panel1MinSize = m_MinSize
            Else
                Me.Panel2MinSize = m_MinSize
            End If
            If m_useAnimations Then
                currentState = SplitterState.Expanding
                ' The expand animation starts from the collapsed edge and moves toward
                ' m_ExpandedDistance on each tick.
                Me.SplitterDistance = Me.CollapsedDistance
                Me.animationTimer.Enabled = True
            Else
                currentState = SplitterState.Expanded
                Me.SplitterDistance = m_ExpandedDistance
                toolTip1.SetToolTip(Me, "Drag to resize; click blue bar to collapse")
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
        'refresh the control
        Me.Refresh()
    End Sub

#End Region

#Region "props"

    <System.ComponentModel.Description("The initial state of the Splitter. Set to True if the control to hide is not visible by default"), _
       System.ComponentModel.Category("Collapsing Options"), _
       System.ComponentModel.Bindable(True), _
       System.ComponentModel.DefaultValue("False")> _
    Public Property IsCollapsed() As Boolean
        Get
            ' Collapsed is read from the splitter position, not from currentState, so it is false
            ' during a collapse animation until the edge is reached.
            Return Me.SplitterDistance = CollapsedDistance()
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' The min size is zeroed first, or the collapsed distance set next would not be
                ' accepted.
                If CollapsedDistance() = 0 Then
                    If Not IsCollapsed OrElse Me.Panel1MinSize <> 0 Then m_MinSize = Me.Panel1MinSize
                    Me.Panel1MinSize = 0
                Else
                    If Not IsCollapsed OrElse Me.Panel2MinSize <> 0 Then m_MinSize = Me.Panel2MinSize
                    Me.Panel2MinSize = 0
                End If
                Me.SplitterDistance = IIf(Value, CollapsedDistance, m_ExpandedDistance)
                currentState = SplitterState.Collapsed
            Else
                ' Setting False only marks the state; the splitter is not moved back to
                ' ExpandedDistance.
                currentState = SplitterState.Expanded
            End If
        End Set
    End Property

    <System.ComponentModel.Description("The initial expanded size of the Splitter."), _
    System.ComponentModel.DefaultValue("100"), _
      System.ComponentModel.Category("Collapsing Options"), _
     System.ComponentModel.Bindable(True)> _
    Public Property ExpandedDistance() As Integer
        Get
            Return m_ExpandedDistance
        End Get
        Set(ByVal Value As Integer)
            m_ExpandedDistance = Value
            ' While collapsed, the new value is only remembered and is used on the next expand.
            If Not IsCollapsed Then
                Me.SplitterDistance = Value
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Determines if the collapse and expanding actions will be animated"), _
      System.ComponentModel.Category("Collapsing Options"), _
       System.ComponentModel.Bindable(True), _
        System.ComponentModel.DefaultValue("True")> _
    Public Property UseAnimations() As Boolean
        Get
            Return m_useAnimations
        End Get
        Set(ByVal Value As Boolean)
            m_useAnimations = Value
        End Set
    End Property

    <System.ComponentModel.Description("The delay in millisenconds between animation steps"), _
      System.ComponentModel.Category("Collapsing Options"), _
       System.ComponentModel.Bindable(True), _
        System.ComponentModel.DefaultValue("20")> _
    Public Property AnimationDelay As Integer
        Get
            Return m_animationDelay
        End Get
        Set(ByVal Value As Integer)
            m_animationDelay = Value
            ' A Windows Forms timer needs an interval above zero, so 0 leaves the previous
            ' interval in place.
            If Value <> 0 Then
                animationTimer.Interval = Value
            End If
        End Set
    End Property

    <System.ComponentModel.Description("The amount of pixels moved in each animation step"), _
    System.ComponentModel.Category("Collapsing Options"), _
     System.ComponentModel.Bindable(True), _
      System.ComponentModel.DefaultValue("20")> _
    Public Property AnimationStep As Integer
        Get
            Return m_animationStep
        End Get
        Set(ByVal Value As Integer)
            m_animationStep = Value
        End Set
    End Property

    <System.ComponentModel.Description("The visual style that will be painted on the control"), _
     System.ComponentModel.Category("Collapsing Options"), _
     System.ComponentModel.DefaultValue("VisualStyles.XP"), _
     System.ComponentModel.Bindable(True)> _
    Public Property VisualStyle() As VisualStyles
        Get
            Return m_visualStyle
        End Get
        Set(ByVal Value As VisualStyles)
            'don't reinvent the wheel let windows paint itself every time the chooser is changed in the design mode
            m_visualStyle = Value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "functions"
    ' toggles the SplitContainer 'open' or 'closed' state 
    Public Overloads Sub ToggleState()
        ToggleSplitter()
    End Sub
    'calculate color
    Private Overloads Shared Function CalculateColor(ByVal front As Color, ByVal back As Color, ByVal alpha As Integer) As Color
        ' Passed...
        ' + the color in the foreground
        ' + the color in the background
        ' + Alpha channel value of the foreground color (0-255)
        ' Returns the color of the foreground over the background,
        ' as if the foreground were transparent (where alpha=0) or 
        ' opaque (alpha=255).
        ' Technical explanation of what this does:
        ' This does linear alpha blending.  If the foreground color
        ' has a value one, and the background has a value zero, the 
        ' final color is some fraction of those values (the fractional
        ' part controlled by the alpha parameter).  Therefore, the
        ' resulting color value is simply:
        ' ( front * alpha/255 + back * (1 - alpha/255) )
        ' The above formula is computed separately for the red, green
        ' and blue elements of the colors, and the resulting value is 
        ' an appropriately composited color.
        Dim frontcolor As System.Drawing.Color
        Dim backcolor As System.Drawing.Color
        'We have to work with opaque colors because transparent
        ' colors lose ther color information when the alpha channel
        ' is zeroed.  Therefore we make the assumption that colors 
        ' are opaque, and the two colors passed by the user are a 
        ' composition which yields the final color.
        frontcolor = System.Drawing.Color.FromArgb(255, front)
        backcolor = System.Drawing.Color.FromArgb(255, back)
        Dim frontR As Single = frontcolor.R
        Dim frontG As Single = frontcolor.G
        Dim frontB As Single = frontcolor.B
        Dim backR As Single = backcolor.R
        Dim backG As Single = backcolor.G
        Dim backB As Single = backcolor.B
        'Alpha blend them and return the result.  Since the
        ' resulting color is opaque, the alpha channel value of it
        ' doesn't really matter.
        Dim Rsum As Single = frontR * alpha / 255.0F + backR * ((255 - alpha) / 255.0F)
        ' CByte rounds to the nearest byte and throws OverflowException if alpha outside 0-255
        ' pushes a channel out of range; for example, front 0, back 255, alpha 70 gives 185.
        Dim Rsum2 As Byte = CByte(Rsum)
        Dim Gsum As Single = frontG * alpha / 255.0F + backG * ((255 - alpha) / 255.0F)
        Dim Gsum2 As Byte = CByte(Gsum)
        Dim Bsum As Single = frontB * alpha / 255.0F + backB * ((255 - alpha) / 255.0F)
        Dim Bsum2 As Byte = CByte(Bsum)
        'Return the resulting color
        Return System.Drawing.Color.FromArgb(255, Rsum2, Gsum2, Bsum2)
    End Function
#End Region

#Region "events"
    'tickin' else
    Private Sub animationTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles animationTimer.Tick
        Select Case currentState
            'collapse
            Case SplitterState.Collapsing
                If IIf(CollapsedDistance() = 0, SplitterDistance <= CollapsedDistance(), SplitterDistance >= CollapsedDistance()) Then
                    Me.SplitterDistance = CollapsedDistance()
                    Me.animationTimer.Enabled = False
                    currentState = SplitterState.Collapsed
                    Me.Invalidate()
                Else
                    ' Moves one step toward the collapsing edge, clamped to 0..Width (Height when horizontal); for example,
                    ' distance 10 with step 20 on Panel1 gives 0, and the next tick stops.
                    Me.SplitterDistance = Math.Max(0, Math.Min(If(Me.Orientation = Orientation.Horizontal, Me.Height, Me.Width), Me.SplitterDistance + (m_animationStep * IIf(CollapsedDistance() = 0, -1, 1))))
                End If
                'expand
            Case SplitterState.Expanding
                'if the splitter is in the final expanded state then stop the animation by disabing the timer
                If IIf(CollapsedDistance() = 0, Me.SplitterDistance >= m_ExpandedDistance, Me.SplitterDistance <= m_ExpandedDistance) Then
                    Me.SplitterDistance = m_ExpandedDistance
                    Me.animationTimer.Enabled = False
                    currentState = SplitterState.Expanded
                    Me.Invalidate()
                Else
                    Me.SplitterDistance = System.Math.Max(0, Math.Min(If(Me.Orientation = Orientation.Horizontal, Me.Height, Me.Width), Me.SplitterDistance + (m_animationStep * IIf(CollapsedDistance() = 0, 1, -1))))
                End If
        End Select
        'do the magic! making the form responsive even from inside the working event
        System.Windows.Forms.Application.DoEvents()
    End Sub

    'On Splitter click toggle the state
    Private Sub CollapsibleSplitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Clicks are ignored while an animation runs; when collapsed, any click on the control
        ' expands it.
        If (hot Or Me.currentState = SplitterState.Collapsed) And Me.currentState <> SplitterState.Collapsing And Me.currentState <> SplitterState.Expanding Then
            ToggleSplitter()
        End If
    End Sub
    'invalidate on enable change
    Private Sub CollapsibleSplitter_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Me.Invalidate()
    End Sub
    'on Mouse down outside the rect determines if we will allow resizing 
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The base handler is skipped on the hot bar or while collapsed, so a click there toggles
        ' the panel instead of starting a drag.
        If Not hot And Not Me.IsCollapsed Then
            MyBase.OnMouseDown(e)
        End If
    End Sub
    'onMouseLeave
    Private Sub CollapsibleSplitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        hot = False
        Me.Cursor = Cursors.Default
        Me.Invalidate()
    End Sub
    'onMouseMove determines state
    Private Sub CollapsibleSplitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' AndAlso binds tighter than OrElse, so the bar is hot when the pointer is over rectBar,
        ' or when collapsed and the pointer is anywhere on the splitter rectangle.
        If rectBar.Contains(e.X, e.Y) OrElse Me.currentState = SplitterState.Collapsed AndAlso SplitterRectangle.Contains(e.X, e.Y) Then
            If Not hot Then
                hot = True
                Me.Cursor = Cursors.Hand
                Me.Invalidate()
            End If
        Else
            If hot Then
                hot = False
                Me.Invalidate()
            End If
            Me.Cursor = Cursors.Default
            If Not Me.IsCollapsed Then
                Me.Cursor = Cursors.Default
            Else
                ' A collapsed splitter shows the split cursor for the orientation; vertical
                ' orientation uses VSplit.
                If Me.Orientation = Orientation.Vertical Then
                    Me.Cursor = Cursors.VSplit
                Else
                    Me.Cursor = Cursors.HSplit
                End If
            End If
        End If
    End Sub
    'paint the bar in the middle of the splitter, the part a click collapses
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim r As Rectangle = Me.SplitterRectangle
        If Me.Orientation = Orientation.Vertical Then
            rectBar = New Rectangle(r.X, r.Y + (r.Height - 80) \ 2, r.Width, 80)
        Else
            rectBar = New Rectangle(r.X + (r.Width - 80) \ 2, r.Y, 80, r.Height)
        End If
        Using b As New SolidBrush(IIf(hot, hotColor, IIf(Me.Enabled, SystemColors.Highlight, SystemColors.ControlDark)))
            e.Graphics.FillRectangle(b, rectBar)
        End Using
        If m_visualStyle = VisualStyles.XP Then ControlPaint.DrawBorder3D(e.Graphics, rectBar, Border3DStyle.RaisedInner)
    End Sub
    'invalidate on resize
    Private Sub CollapsibleSplitter_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'a collapsed splitter stays at the edge (Mono's resize puts back the fixed panel's last width)
        If currentState = SplitterState.Collapsed AndAlso Not IsCollapsed Then Me.SplitterDistance = CollapsedDistance()
        Me.Invalidate()
    End Sub
    'check collapse state
    Private Sub CollapsibleSplitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Me.SplitterMoved
        ' SplitterMoved also fires for every animation step and for the collapsed edge, so only
        ' moves made while fully expanded, away from the edge, are remembered as the size to
        ' expand back to.
        If Not Me.SplitterDistance = CollapsedDistance() And Me.currentState = SplitterState.Expanded Then
            m_ExpandedDistance = Me.SplitterDistance
        End If
    End Sub
#End Region

End Class
