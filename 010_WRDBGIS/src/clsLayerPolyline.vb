' Wraps a DotSpatial feature layer so its line color, width and dash style can be edited in a
' property grid and saved in a Layer_n INI section. For a clsLayerPolygon instance the values live
' in the polygon symbolizer's outline strokes; otherwise they live in the line symbolizer's
' strokes. Getters read a value only when exactly one stroke exists and return defaults otherwise.
' Each setter rebuilds that single SimpleStroke from the new value plus the other two current
' values, then refreshes the map when it is enabled. Setters do nothing when there is no
' symbolizer, or when a polygon has no outline symbolizer.
Imports System.ComponentModel
Imports DotSpatial.Controls
Imports DotSpatial.Symbology

Public Class clsLayerPolyline
    Inherits clsLayer

    Friend Sub New(ByVal GisMap As Map, ByVal Layer As FeatureLayer)
        MyBase.New(GisMap, Layer)
    End Sub

    Friend Overrides Sub Load(ByVal IniFile As WRDB.Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Load(IniFile, LayerNum)
        With IniFile
            ' Color is applied first, then width, then pattern. Each setter copies the other two
            ' values from the stroke built by the previous step, so all three end up in one
            ' stroke.
            LineColor = ColorFromName(.GetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerColor, "Black"))
            ' The stored width text is converted implicitly to Single; a missing key gives 0.
            LineWidth = .GetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerLineWidth, "0")
            LinePattern = Drawing.Drawing2D.DashStyle.Solid
            Dim s As String = .GetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerPattern, Drawing.Drawing2D.DashStyle.Solid.ToString)
            ' LinePattern is passed ByRef, so Visual Basic writes the result back through the
            ' setter after TryParse returns; text that does not parse yields the enum default,
            ' Solid.
            [Enum].TryParse(s, LinePattern)
        End With
    End Sub

    Friend Overrides Sub Save(ByVal IniFile As WRDB.Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Save(IniFile, LayerNum)
        With IniFile
            ' Colors are stored by Color.Name and read back with ColorFromName, or as ARGB hex
            ' when the name is not a known color.
            .SetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerColor, LineColor.Name)
            .SetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerLineWidth, LineWidth.ToString)
            .SetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerPattern, LinePattern.ToString)
        End With
    End Sub

    <DescriptionAttribute("Line color."), _
     CategoryAttribute("Polyline Settings"), _
     DisplayName("Color")> _
    Public Property LineColor As Color
        Get
            If Not Layer.Symbolizer Is Nothing Then
                ' Polygons draw their border with the outline symbolizer, so the subclass's line
                ' settings come from its strokes rather than from a LineSymbolizer.
                If TypeOf Me Is clsLayerPolygon Then
                    With CType(Layer.Symbolizer, PolygonSymbolizer)
                        If Not .OutlineSymbolizer Is Nothing AndAlso .OutlineSymbolizer.Strokes.Count = 1 Then
                            Return CType(.OutlineSymbolizer.Strokes(0), SimpleStroke).Color
                        End If
                    End With
                Else
                    With CType(Layer.Symbolizer, LineSymbolizer)
                        If .Strokes.Count = 1 Then Return CType(.Strokes(0), SimpleStroke).Color
                    End With
                End If
            End If
            ' Reached when there is no symbolizer, no outline, or a stroke count other than one.
            Return Color.White
        End Get
        Set(value As Color)
            Dim Strokes As IList(Of IStroke) = Nothing
            If Not Layer.Symbolizer Is Nothing Then
                If TypeOf Me Is clsLayerPolygon Then
                    With CType(Layer.Symbolizer, PolygonSymbolizer)
                        If Not .OutlineSymbolizer Is Nothing Then
                            Strokes = .OutlineSymbolizer.Strokes
                        End If
                    End With
                Else
                    Strokes = CType(Layer.Symbolizer, LineSymbolizer).Strokes
                End If
            End If
            ' Leaves the layer unchanged and skips the refresh when there is no stroke list to
            ' edit.
            If Strokes Is Nothing Then Exit Property

            With Strokes
                ' LineWidth and LinePattern are read before Clear, while the old stroke still
                ' exists; after Clear their getters would return 1 and Solid. For example, width 2
                ' and Dash with a new color of Blue gives one stroke of width 2, Blue, Dash.
                Dim ss As New SimpleStroke(LineWidth, value)
                ss.DashStyle = LinePattern
                .Clear()
                .Add(ss)
            End With

            'Redraw
            If Map.Enabled = True Then Map.Refresh()
        End Set
    End Property

    <DescriptionAttribute("Line width."), _
     CategoryAttribute("Polyline Settings"), _
     DisplayName("Width")> _
    Public Property LineWidth As Single
        Get
            If Not Layer.Symbolizer Is Nothing Then
                If TypeOf Me Is clsLayerPolygon Then
                    With CType(Layer.Symbolizer, PolygonSymbolizer)
                        If Not .OutlineSymbolizer Is Nothing AndAlso .OutlineSymbolizer.Strokes.Count = 1 Then
                            Return CType(.OutlineSymbolizer.Strokes(0), SimpleStroke).Width
                        End If
                    End With
                Else
                    With CType(Layer.Symbolizer, LineSymbolizer)
                        If .Strokes.Count = 1 Then Return CType(.Strokes(0), SimpleStroke).Width
                    End With
                End If
            End If
            ' Used whenever the stroke count is not exactly one, so setting any one property on a
            ' multi-stroke layer collapses it to a single stroke with this width.
            Return 1    'Default size
        End Get
        Set(value As Single)
            Dim Strokes As IList(Of IStroke) = Nothing
            If Not Layer.Symbolizer Is Nothing Then
                If TypeOf Me Is clsLayerPolygon Then
                    With CType(Layer.Symbolizer, PolygonSymbolizer)
                        If Not .OutlineSymbolizer Is Nothing Then
                            Strokes = .OutlineSymbolizer.Strokes
                        End If
                    End With
                Else
                    Strokes = CType(Layer.Symbolizer, LineSymbolizer).Strokes
                End If
            End If
            If Strokes Is Nothing Then Exit Property

            With Strokes
                ' LineColor is evaluated before the stroke list is cleared, which keeps the
                ' existing color.
                Dim ss As New SimpleStroke(value, LineColor)
                ss.DashStyle = LinePattern
                .Clear()
                .Add(ss)
            End With

            'Redraw
            If Map.Enabled = True Then Map.Refresh()
        End Set
    End Property

    <DisplayName("Pattern"), _
    DescriptionAttribute("Pattern used for line or border."), _
     CategoryAttribute("Polyline Settings")> _
    Public Property LinePattern As Drawing.Drawing2D.DashStyle
        Get
            If Not Layer.Symbolizer Is Nothing Then
                If TypeOf Me Is clsLayerPolygon Then
                    With CType(Layer.Symbolizer, PolygonSymbolizer)
                        If Not .OutlineSymbolizer Is Nothing AndAlso .OutlineSymbolizer.Strokes.Count = 1 Then
                            Return CType(.OutlineSymbolizer.Strokes(0), SimpleStroke).DashStyle
                        End If
                    End With
                Else
                    With CType(Layer.Symbolizer, LineSymbolizer)
                        If .Strokes.Count = 1 Then Return CType(.Strokes(0), SimpleStroke).DashStyle
                    End With
                End If
            End If
            Return Drawing.Drawing2D.DashStyle.Solid
        End Get
        Set(value As Drawing.Drawing2D.DashStyle)
            Dim Strokes As IList(Of IStroke) = Nothing
            If Not Layer.Symbolizer Is Nothing Then
                If TypeOf Me Is clsLayerPolygon Then
                    With CType(Layer.Symbolizer, PolygonSymbolizer)
                        If Not .OutlineSymbolizer Is Nothing Then
                            Strokes = .OutlineSymbolizer.Strokes
                        End If
                    End With
                Else
                    Strokes = CType(Layer.Symbolizer, LineSymbolizer).Strokes
                End If
            End If
            If Strokes Is Nothing Then Exit Property

            With Strokes
                ' Width and color are taken from the current stroke before it is removed.
                Dim ss As New SimpleStroke(LineWidth, LineColor)
                ss.DashStyle = value
                .Clear()
                .Add(ss)
            End With

            'Redraw
            If Map.Enabled = True Then Map.Refresh()
        End Set
    End Property

End Class
