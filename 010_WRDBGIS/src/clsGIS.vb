' Wraps DotSpatial feature layers on a map so the rest of the program can reorder, rename, show or
' hide, remove and persist them. The shared Reset functions choose a point, polyline or polygon
' wrapper from the layer's feature type, finding the layer either by position or by legend text.
' Each wrapper holds the map and the layer and edits the map's layer collection directly, and
' MoveTop and MoveUp treat the end of that collection as the top. Load and Save read and write one
' INI section per layer, named Layer_ plus the layer number, and the point subclass adds symbol
' color, size and shape to both.
Imports DotSpatial
Imports DotSpatial.Symbology
Imports DotSpatial.Data
Imports DotSpatial.Topology
Imports System.Drawing
Imports System.IO

Public Class clsGIS
End Class
Public MustInherit Class clsLayer
    Public Layer As FeatureLayer
    Friend Map As Controls.Map

    'constructor
    Friend Sub New(ByVal GisMap As Controls.Map, ByVal Layer As FeatureLayer)
        Map = GisMap
        Me.Layer = Layer
        ShapeFileName = Layer.DataSet.Filename
    End Sub

    'get the layer's type
    Friend Function LayerType() As FeatureType
        Return LayerType(Layer)
    End Function
    Friend Shared Function LayerType(ByVal Layer As FeatureLayer) As FeatureType
        Return Layer.DataSet.FeatureType
    End Function

    'reference the shapefile
    Friend Function ShapeFile(ByVal hdl As Integer) As Shapefile
        ' Looks up a layer by its index in the map, not this wrapper's own layer.
        Return CType(Map.Layers(hdl), FeatureLayer).DataSet
    End Function
    Friend Function ShapeFile() As Shapefile
        Return Layer.DataSet
    End Function

    'reset the layer
    Public Shared Function Reset(ByVal Map As Controls.Map, ByVal LayerPosition As Integer) As clsLayer
        Try

            'reset
            Reset = Nothing
            ' A map layer that is not a FeatureLayer fails the implicit conversion here and ends
            ' in the Catch, which also returns Nothing.
            Select Case LayerType(Map.Layers(LayerPosition))
                Case FeatureType.Point : Return New clsLayerPoint(Map, Map.Layers(LayerPosition))
                Case FeatureType.Line : Return New clsLayerPolyline(Map, Map.Layers(LayerPosition))
                Case FeatureType.Polygon : Return New clsLayerPolygon(Map, Map.Layers(LayerPosition))
            End Select
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function Reset(ByVal Map As Controls.Map, ByVal LayerName As String) As clsLayer

        'check layers
        For n = 0 To Map.Layers.Count - 1
            ' The match ignores case because both sides are upper-cased, and the first matching
            ' layer wins. For example, "rivers" finds a layer whose legend text is "Rivers".
            If Map.Layers(n).LegendText.ToUpper = LayerName.ToUpper Then Return Reset(Map, n)
        Next n

        'not found
        Return Nothing

    End Function

    'move layer
    Friend Sub MoveBelowPolylineLayers()
        Try

            'make sure it is a polygon
            If LayerType(Layer) <> FeatureType.Polygon Then Exit Sub

            'check layers
            With Map
                ' Scans only the layers below this one. The first non-polygon found becomes the
                ' target slot, so the polygon ends up just under the lowest line or point layer.
                ' For example, [PolyA, Line, Point, PolyB] becomes [PolyA, PolyB, Line, Point].
                For n = 0 To .Layers.IndexOf(Layer) - 1

                    'move
                    If LayerType(.Layers(n)) <> FeatureType.Polygon Then
                        ' The dispose lock brackets the remove and reinsert so the layer object
                        ' stays usable while it is briefly out of the collection. Because n is
                        ' below the layer's old index, removing the layer does not shift slot n.
                        Layer.LockDispose()
                        .Layers.Remove(Layer)
                        .Layers.Insert(n, Layer)
                        Layer.UnlockDispose()
                        Exit For
                    End If

                Next n
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
    Friend Sub MoveUp()
        With Map
            Dim n As Integer = .Layers.IndexOf(Layer)
            ' The last layer is already on top, so it is left in place.
            If n < .Layers.Count - 1 Then
                Layer.LockDispose()
                .Layers.Remove(Layer)
                ' After the removal, the former upper neighbour sits at n, so inserting at n+1
                ' swaps the two. For example, [A,B,C] with B becomes [A,C,B].
                .Layers.Insert(n + 1, Layer)
                Layer.UnlockDispose()
            End If
        End With
    End Sub
    Friend Sub MoveTop()
        With Map
            Layer.LockDispose()
            .Layers.Remove(Layer)
            ' Count is read after the removal, so this appends the layer at the end of the
            ' collection.
            .Layers.Insert(.Layers.Count, Layer)
            Layer.UnlockDispose()
        End With
    End Sub
    Friend Sub MoveDown()
        With Map
            Dim n As Integer = .Layers.IndexOf(Layer)
            If n > 0 Then
                Layer.LockDispose()
                .Layers.Remove(Layer)
                ' Mirrors MoveUp. For example, [A,B,C] with B becomes [B,A,C]. A layer already at
                ' index 0 stays where it is.
                .Layers.Insert(n - 1, Layer)
                Layer.UnlockDispose()
            End If
        End With
    End Sub

    'remove layer
    Friend Sub Remove()
        With Map
            .Layers.Remove(Layer)
            ' The layer is disposed after leaving the map, so this wrapper should not be used
            ' afterwards.
            Layer.Dispose()
        End With
    End Sub

    'properties
    Friend Property Visible() As Boolean
        Get
            Return Layer.IsVisible
        End Get
        Set(ByVal value As Boolean)
            Layer.IsVisible = value
        End Set
    End Property

    'set name
    Friend Sub SetName(ByVal Name As String)

        'apply name
        Layer.LegendText = Name

    End Sub

    'load/save
    Friend Overridable Sub Load(ByVal IniFile As Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        With IniFile
            ' The stored text is converted to Boolean, and the layer is visible when the key is
            ' absent.
            Visible = .GetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerVisible, "True")
        End With
    End Sub
    Friend Overridable Sub Save(ByVal IniFile As Project.clsWRDBIniFile, ByVal LayerNum As Integer)

        'save path and file
        With IniFile
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPath, FileName)
            ' The relative path is taken from the INI file's own folder, so the project can be
            ' found again after the folder is moved.
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerRelativePath, GetRelativePath(Path.GetDirectoryName(.FileName), FileName))
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerName, Name)
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerVisible, Visible.ToString)
        End With

    End Sub


    ' public parameters
    <System.ComponentModel.DisplayName("(Name)"), System.ComponentModel.Category("(General)"), System.ComponentModel.Description("Layer name.")> Public Property Name() As String
        Get
            Return Layer.LegendText
        End Get
        Set(ByVal value As String)
            Layer.LegendText = value
            ' Unlike SetName, this setter also refreshes the form's layer list when that form
            ' exists.
            If GISForm IsNot Nothing Then GISForm.RefreshLayerList()
        End Set
    End Property
    ''' <summary>
    ''' The System.ComponentModel attributes on these properties set the name, group and help text a
    ''' property grid shows.
    ''' </summary>
    <System.ComponentModel.Category("(General)"), System.ComponentModel.Description("Shape file name."), System.ComponentModel.ReadOnly(True), System.ComponentModel.DisplayName("File Name")> Public ReadOnly Property FileName() As String
        Get
            Return Layer.DataSet.Filename
        End Get
    End Property

End Class
Public Class clsLayerPoint : Inherits clsLayer

    'constructor
    Friend Sub New(ByVal GisMap As Controls.Map, ByVal Layer As FeatureLayer)
        MyBase.New(GisMap, Layer)
    End Sub

    'load/save
    Friend Overrides Sub Load(ByVal IniFile As Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        ' The base class is loaded first, so visibility is applied before the symbol settings.
        MyBase.Load(IniFile, LayerNum)
        With IniFile

            'load settings
            Dim clr As Color = ColorFromName(.GetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPointColor, "Unknown"))
            ' A color that is neither a known color nor has non-zero alpha is treated as
            ' unreadable, and the current fill is kept.
            If clr.IsKnownColor OrElse clr.A <> 0 Then PointColor = clr
            PointSize = .GetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPointSize, "10")
            ' Color and size are applied before the shape because the PointType setter rebuilds
            ' the symbolizer from the current PointColor and PointSize.
            PointType = PointShape.Ellipse
            Dim buffer As String = .GetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPointType, PointShape.Ellipse.ToString)
            ' Passing a property ByRef makes Visual Basic write the result back through the
            ' PointType setter after the call.
            [Enum].TryParse(buffer, PointType)

        End With
    End Sub
    Friend Overrides Sub Save(ByVal IniFile As Project.clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Save(IniFile, LayerNum)
        With IniFile

            'save settings
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPointColor, PointColor.Name)
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPointSize, PointSize.ToString)
            .SetKey("Layer_" & LayerNum, Project.clsWRDBIniFile.enumKey.keyMapLayerPointType, PointType.ToString)
        End With
    End Sub

    ' public parameters
    <System.ComponentModel.DisplayName("Color"), System.ComponentModel.Description("Point color."), System.ComponentModel.Category("Point Settings")> Public Property PointColor() As Color
        Get
            If Layer.Symbolizer IsNot Nothing Then
                Return CType(Layer.Symbolizer, PointSymbolizer).GetFillColor()
            Else
                Return Color.White
            End If
        End Get
        Set(ByVal value As Color)
            CType(Layer.Symbolizer, PointSymbolizer).SetFillColor(value)
        End Set
    End Property
    <System.ComponentModel.DisplayName("Size"), System.ComponentModel.Description("Point size."), System.ComponentModel.Category("Point Settings")> Public Property PointSize() As Single
        Get
            If Layer.Symbolizer IsNot Nothing Then
                ' Only the width is reported, because the setter always writes a square size.
                Return CType(Layer.Symbolizer, PointSymbolizer).GetSize().Width
            Else
                Return 1
            End If
        End Get
        Set(ByVal value As Single)
            CType(Layer.Symbolizer, PointSymbolizer).SetSize(New Size2D(value, value))
        End Set
    End Property
    <System.ComponentModel.Category("Point Settings"), System.ComponentModel.Description("Point type."), System.ComponentModel.DisplayName("Type")> Public Property PointType() As PointShape
        Get
            If Layer.Symbolizer IsNot Nothing Then
                ' The shape of the first symbol in the symbolizer is reported as the shape of the
                ' whole layer.
                Return CType(Layer.Symbolizer, PointSymbolizer).Symbols(0).SymbolType
            Else
                Return PointShape.Ellipse
            End If
        End Get
        Set(ByVal value As PointShape)
            ' Replaces the whole symbolizer rather than editing it, carrying over the current
            ' color and size.
            Dim sym As New DotSpatial.Symbology.PointSymbolizer(PointColor, value, PointSize)
            Layer.Symbolizer = sym
        End Set
    End Property

End Class
