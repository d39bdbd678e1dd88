' Stand-in for DotSpatial.Symbology (DotSpatial is not served): feature layers and their symbolizers as value
' holders, with only the members the map program calls; the map stand-in draws with them.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DotSpatial.Data
Imports DotSpatial.Topology

Namespace DotSpatial.Symbology
    Public Interface IFeatureSymbolizer
    End Interface
    Public Interface IStroke
    End Interface
    Public Interface IPattern
    End Interface
    Public Interface ISymbol
        ReadOnly Property SymbolType As PointShape
    End Interface

    Public Enum PointShape
        Ellipse
        Rectangle
        Triangle
        Diamond
    End Enum

    Public Structure Size2D
        Public Width As Double, Height As Double
        Public Sub New(Width As Double, Height As Double)
            Me.Width = Width : Me.Height = Height
        End Sub
    End Structure

    Public Class SimpleSymbol
        Implements ISymbol
        Public Color As Color, Shape As PointShape, Size As Size2D
        Public ReadOnly Property SymbolType As PointShape Implements ISymbol.SymbolType
            Get
                ' SymbolType gives the point shape here. In DotSpatial it names the kind of symbol
                ' (simple, character or picture) instead.
                Return Shape
            End Get
        End Property
    End Class

    Public Class PointSymbolizer
        Implements IFeatureSymbolizer
        Public ReadOnly Property Symbols As New List(Of ISymbol)

        Public Sub New(Color As Color, Shape As PointShape, Size As Single)
            Symbols.Add(New SimpleSymbol With {.Color = Color, .Shape = Shape, .Size = New Size2D(Size, Size)})
        End Sub
        Public Function GetFillColor() As Color
            Return CType(Symbols(0), SimpleSymbol).Color
        End Function
        Public Sub SetFillColor(Color As Color)
            CType(Symbols(0), SimpleSymbol).Color = Color
        End Sub
        Public Function GetSize() As Size2D
            Return CType(Symbols(0), SimpleSymbol).Size
        End Function
        Public Sub SetSize(Size As Size2D)
            CType(Symbols(0), SimpleSymbol).Size = Size
        End Sub
    End Class

    Public Class SimpleStroke
        Implements IStroke
        Public Property Color As Color
        Public Property Width As Single
        Public Property DashStyle As DashStyle = DashStyle.Solid
        Public Sub New(Width As Single, Color As Color)
            Me.Width = Width : Me.Color = Color
        End Sub
    End Class

    Public Class LineSymbolizer
        Implements IFeatureSymbolizer
        Public ReadOnly Property Strokes As IList(Of IStroke) = New List(Of IStroke)
        Public Sub New(Color As Color, Width As Single)
            Strokes.Add(New SimpleStroke(Width, Color))
        End Sub
    End Class

    Public Class SimplePattern
        Implements IPattern
        Public Property FillColor As Color
        Public Property Opacity As Single = 1
        Public Sub New(FillColor As Color)
            Me.FillColor = FillColor
        End Sub
    End Class

    Public Class PolygonSymbolizer
        Implements IFeatureSymbolizer
        Public ReadOnly Property Patterns As IList(Of IPattern) = New List(Of IPattern)
        Public Property OutlineSymbolizer As LineSymbolizer
        Public Sub New(FillColor As Color, OutlineColor As Color)
            Patterns.Add(New SimplePattern(FillColor))
            OutlineSymbolizer = New LineSymbolizer(OutlineColor, 1)
        End Sub
        Public Function GetFillColor() As Color
            Return If(Patterns.Count = 0, Color.Transparent, CType(Patterns(0), SimplePattern).FillColor)
        End Function
        Public Sub SetFillColor(Color As Color)
            If Patterns.Count = 0 Then Patterns.Add(New SimplePattern(Color)) Else CType(Patterns(0), SimplePattern).FillColor = Color
        End Sub
    End Class

    Public Interface IMapLayer
        Property LegendText As String
        ReadOnly Property DataSet As IFeatureSet
        Property IsVisible As Boolean
    End Interface

    ''' <summary>A layer showing one feature set, with a symbolizer chosen by its feature type.</summary>
    Public Class FeatureLayer
        Implements IMapLayer, IDisposable
        Public Property LegendText As String Implements IMapLayer.LegendText
        Public ReadOnly Property DataSet As IFeatureSet Implements IMapLayer.DataSet
        Public Property IsVisible As Boolean = True Implements IMapLayer.IsVisible
        Public Property Symbolizer As IFeatureSymbolizer
        Private DisposeLocks As Integer

        Public Sub New(DataSet As IFeatureSet)
            _DataSet = DataSet
            LegendText = IO.Path.GetFileNameWithoutExtension(DataSet.Filename)
            ' Each feature type gets fixed default colours here, and an Unspecified type leaves
            ' Symbolizer as Nothing. DotSpatial gives a new layer's default symbolizer a random
            ' colour.
            Select Case DataSet.FeatureType
                Case FeatureType.Point : Symbolizer = New PointSymbolizer(Color.Blue, PointShape.Ellipse, 8)
                Case FeatureType.Line : Symbolizer = New LineSymbolizer(Color.Black, 1)
                Case FeatureType.Polygon : Symbolizer = New PolygonSymbolizer(Color.LightGreen, Color.Black)
            End Select
        End Sub

        'while locked (taken out of a layer list to be put back), Dispose leaves the layer usable
        Public Sub LockDispose()
            DisposeLocks += 1
        End Sub
        Public Sub UnlockDispose()
            DisposeLocks -= 1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If DisposeLocks = 0 Then DataSet.Features.Clear()
        End Sub
    End Class
End Namespace
