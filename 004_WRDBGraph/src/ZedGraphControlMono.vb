''' <summary>
''' The graph control. ZedGraph draws the zoom rectangle while the mouse drags with the Windows GDI
''' (gdi32 CreatePen), which Mono does not have: that drawing is left out here, and the zoom itself is
''' still made when the button is let go.
''' </summary>
Friend Class ZedGraphControlMono
    Inherits ZedGraph.ZedGraphControl

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            MyBase.OnMouseMove(e)
        Catch ex As EntryPointNotFoundException
        End Try
    End Sub

End Class
