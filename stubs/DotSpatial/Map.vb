' Stand-in for DotSpatial.Controls.Map (DotSpatial is not served; the map is a renderer): a control that holds
' its layers (index 0 at the bottom) and draws them plainly, scaled to fit.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms
Imports NetTopologySuite.Geometries
Imports DotSpatial.Symbology

Namespace DotSpatial.Controls
    Public Class Map
        Inherits Control
        Public ReadOnly Property Layers As New LayerCollection(Me)

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Class LayerCollection
            Inherits Collection(Of IMapLayer)
            Private ReadOnly Owner As Map
            Friend Sub New(Owner As Map)
                Me.Owner = Owner
            End Sub
            Protected Overrides Sub InsertItem(index As Integer, item As IMapLayer)
                MyBase.InsertItem(index, item)
                Owner.Invalidate()
            End Sub
            Protected Overrides Sub RemoveItem(index As Integer)
                MyBase.RemoveItem(index)
                Owner.Invalidate()
            End Sub
        End Class

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' On every paint the view is refit to the envelope of all layers' features, hidden
            ' layers included. DotSpatial's map instead keeps a view extent that the user pans and
            ' zooms.
            Dim ext As New Envelope
            For Each l As FeatureLayer In Layers
                For Each f In l.DataSet.Features
                    ext.ExpandToInclude(f.Geometry.EnvelopeInternal)
                Next
            Next
            If ext.IsNull Then Exit Sub
            Dim scale = Math.Min((Width - 20) / Math.Max(ext.Width, 0.000001), (Height - 20) / Math.Max(ext.Height, 0.000001))
            Dim toScreen = Function(c As Coordinate) New PointF(CSng(10 + (c.X - ext.MinX) * scale), CSng(Height - 10 - (c.Y - ext.MinY) * scale))
            Dim g = e.Graphics
            For Each l As FeatureLayer In Layers
                If Not l.IsVisible Then Continue For
                For Each f In l.DataSet.Features
                    For i = 0 To f.Geometry.NumGeometries - 1
                        Dim geo = f.Geometry.GetGeometryN(i)
                        If TypeOf l.Symbolizer Is PointSymbolizer Then
                            ' Only the first symbol of a point symbolizer is drawn. The same holds
                            ' for the first pattern of a polygon symbolizer at the fill below.
                            ' DotSpatial draws every symbol or pattern, stacked.
                            Dim s = CType(CType(l.Symbolizer, PointSymbolizer).Symbols(0), SimpleSymbol)
                            Dim p = toScreen(geo.Coordinate), r = CSng(s.Size.Width / 2)
                            Using b As New SolidBrush(s.Color)
                                Select Case s.Shape
                                    Case PointShape.Ellipse : g.FillEllipse(b, p.X - r, p.Y - r, 2 * r, 2 * r)
                                    Case PointShape.Rectangle : g.FillRectangle(b, p.X - r, p.Y - r, 2 * r, 2 * r)
                                    Case PointShape.Triangle : g.FillPolygon(b, {New PointF(p.X, p.Y - r), New PointF(p.X + r, p.Y + r), New PointF(p.X - r, p.Y + r)})
                                    Case Else : g.FillPolygon(b, {New PointF(p.X, p.Y - r), New PointF(p.X + r, p.Y), New PointF(p.X, p.Y + r), New PointF(p.X - r, p.Y)})
                                End Select
                            End Using
                        ElseIf TypeOf l.Symbolizer Is PolygonSymbolizer Then
                            Dim ps = CType(l.Symbolizer, PolygonSymbolizer)
                            Dim pts = geo.Coordinates.Select(toScreen).ToArray
                            If ps.Patterns.Count > 0 Then
                                Dim pat = CType(ps.Patterns(0), SimplePattern)
                                Using b As New SolidBrush(Color.FromArgb(CInt(pat.FillColor.A * Math.Max(0, Math.Min(1, pat.Opacity))), pat.FillColor))
                                    g.FillPolygon(b, pts)
                                End Using
                            End If
                            If ps.OutlineSymbolizer IsNot Nothing Then DrawStrokes(g, ps.OutlineSymbolizer, pts)
                        ElseIf TypeOf l.Symbolizer Is LineSymbolizer Then
                            DrawStrokes(g, l.Symbolizer, geo.Coordinates.Select(toScreen).ToArray)
                        End If
                    Next
                Next
            Next
        End Sub

        Private Shared Sub DrawStrokes(g As Graphics, ls As LineSymbolizer, pts As PointF())
            If pts.Length < 2 Then Exit Sub
            For Each s As SimpleStroke In ls.Strokes
                Using p As New Pen(s.Color, s.Width) With {.DashStyle = s.DashStyle}
                    g.DrawLines(p, pts)
                End Using
            Next
        End Sub
    End Class
End Namespace
