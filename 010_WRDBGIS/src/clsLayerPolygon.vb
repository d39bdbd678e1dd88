' Adds polygon fill settings to the line settings inherited from clsLayerPolyline. The fill color
' and opacity are read and written directly on the layer's PolygonSymbolizer and saved in the same
' Layer_n INI section. Filled is not stored separately on the symbolizer: a transparent fill color
' means unfilled. PreviousColor remembers the last real color, so switching Filled back on
' restores it.
Imports System.ComponentModel
Imports DotSpatial.Controls
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports DotSpatial.Topology

Public Class clsLayerPolygon
    Inherits clsLayerPolyline

    'HIDEME@START
    Private PreviousColor As Color = Color.Red

    Friend Sub New(ByVal GisMap As Map, ByVal Layer As FeatureLayer)
        MyBase.New(GisMap, Layer)
    End Sub

    Friend Overrides Sub Load(ByVal IniFile As WRDB.Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Load(IniFile, LayerNum)
        With IniFile
            ' FillColor is set before Filled so the loaded color becomes PreviousColor;
            ' Filled=True then reapplies that same color instead of the Red default.
            FillColor = ColorFromName(.GetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerFillColor, "White"))
            Filled = .GetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerFillFilled, "True")
            FillOpacity = .GetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerFillOpacity, "1")
        End With
    End Sub

    Friend Overrides Sub Save(ByVal IniFile As WRDB.Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Save(IniFile, LayerNum)
        With IniFile
            .SetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerFillFilled, Filled.ToString)
            .SetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerFillColor, FillColor.Name)
            .SetKey("Layer_" & LayerNum, WRDB.Project.clsWRDBIniFile.enumKey.LayerFillOpacity, FillOpacity.ToString)
        End With
    End Sub
    'HIDEME@END

    <DisplayName("Filled?"), _
     CategoryAttribute("Polygon Fill Settings"), _
     Description("Shapes are filled?")> _
    Public Property Filled As Boolean
        Get
            If Not Layer.Symbolizer Is Nothing Then
                Return CType(Layer.Symbolizer, PolygonSymbolizer).GetFillColor <> Color.Transparent
            End If
            Return False    'Fill is turned off
        End Get
        Set(value As Boolean)
            ' For example, with a Blue fill, setting Filled to False keeps Blue in PreviousColor
            ' and makes the fill Transparent; setting Filled to True applies Blue again.
            If value = True Then
                FillColor = PreviousColor
            Else
                PreviousColor = FillColor
                FillColor = Color.Transparent
            End If
        End Set
    End Property

    <CategoryAttribute("Polygon Fill Settings"), _
    Description("Fill color."), _
    DisplayName("Color")> _
    Public Property FillColor As Color
        Get
            If Not Layer.Symbolizer Is Nothing Then
                Return CType(Layer.Symbolizer, PolygonSymbolizer).GetFillColor
            End If
            Return Color.Red
        End Get
        Set(value As Color)
            If Not Layer.Symbolizer Is Nothing Then
                CType(Layer.Symbolizer, PolygonSymbolizer).SetFillColor(value)
                'Update fill and legend color
                If Map.Enabled = True Then Map.Refresh()
            End If
            ' Only real colors are remembered, so the Transparent written by Filled=False cannot
            ' overwrite the color to restore.
            If value <> Color.Transparent Then PreviousColor = value
        End Set
    End Property

    <DisplayName("Opacity"), _
     CategoryAttribute("Polygon Fill Settings"), _
     Description("Opacity used to fill shapes (0.0=transparent, 1.0=opaque).")> _
    Public Property FillOpacity As Single
        Get
            If Not Layer.Symbolizer Is Nothing Then
                ' Reads the first fill pattern and rounds to two decimals, so 0.456 becomes 0.46.
                Return Math.Round(CType(CType(Layer.Symbolizer, PolygonSymbolizer).Patterns(0), SimplePattern).Opacity, 2)
            End If
            Return 1    'Fully opaqued
        End Get
        Set(value As Single)
            If Not Layer.Symbolizer Is Nothing Then
                Dim PoSym As PolygonSymbolizer = Layer.Symbolizer
                ' Reuses the single existing pattern so its color is kept. With none or several
                ' patterns, a new one in the current fill color is used instead. Afterwards
                ' exactly one pattern remains, which the getter relies on.
                Dim Pattern As New SimplePattern(FillColor)
                If PoSym.Patterns.Count = 1 Then
                    Pattern = PoSym.Patterns(0)
                End If
                Pattern.Opacity = value
                PoSym.Patterns.Clear()
                PoSym.Patterns.Add(Pattern)

            End If
        End Set
    End Property


End Class
