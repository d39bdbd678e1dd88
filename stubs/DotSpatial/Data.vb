' Stand-in for DotSpatial.Data, DotSpatial.Topology and DotSpatial.Projections (DotSpatial is not served):
' only the members the map program calls. Shapefiles are read and written by NetTopologySuite.IO.Esri.Shapefile,
' projections are parsed and applied by ProjNET.
Imports System.IO
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations
Imports Esri = NetTopologySuite.IO.Esri

Namespace DotSpatial.Topology
    Public Enum FeatureType
        Unspecified
        Point
        Line
        Polygon
    End Enum
End Namespace

Namespace DotSpatial.Projections
    ''' <summary>A coordinate system held as the WKT text of a .prj file.</summary>
    Public Class ProjectionInfo
        Public ReadOnly Property Wkt As String
        Friend ReadOnly Property CoordinateSystem As CoordinateSystem

        Private Sub New(Wkt As String)
            Me.Wkt = Wkt
            CoordinateSystem = CType(New CoordinateSystemFactory().CreateFromWkt(Wkt), CoordinateSystem)
        End Sub

        Public Shared Function FromEsriString(Wkt As String) As ProjectionInfo
            If String.IsNullOrWhiteSpace(Wkt) Then Return Nothing
            Return New ProjectionInfo(Wkt.Trim)
        End Function

        Public Function ToEsriString() As String
            Return Wkt
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, ProjectionInfo)
            If other Is Nothing Then Return False
            Return Wkt = other.Wkt OrElse CoordinateSystem.EqualParams(other.CoordinateSystem)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return CoordinateSystem.Name.GetHashCode
        End Function
    End Class
End Namespace

Namespace DotSpatial.Data
    Public Interface IFeatureSet
        ReadOnly Property Filename As String
        ReadOnly Property FeatureType As Topology.FeatureType
        ReadOnly Property Features As List(Of IFeature)
    End Interface

    ''' <summary>A shapefile read whole into memory; Save/SaveAs write it back with its .prj.</summary>
    Public Class Shapefile
        Implements IFeatureSet

        Public ReadOnly Property Filename As String Implements IFeatureSet.Filename
        Public ReadOnly Property FeatureType As Topology.FeatureType Implements IFeatureSet.FeatureType
        Public ReadOnly Property Features As New List(Of IFeature) Implements IFeatureSet.Features
        Public Property Projection As Projections.ProjectionInfo

        Public Sub Open(FileName As String)
            _Filename = FileName
            Dim st = Esri.Shapefile.GetShapeType(FileName)
            ' Point and multipoint shapefiles both come out as Point here; DotSpatial has a
            ' separate MultiPoint feature type for multipoint files.
            If Esri.ShapeTypeExtensions.IsPoint(st) OrElse Esri.ShapeTypeExtensions.IsMultiPoint(st) Then
                _FeatureType = Topology.FeatureType.Point
            ElseIf Esri.ShapeTypeExtensions.IsPolyLine(st) Then
                _FeatureType = Topology.FeatureType.Line
            ElseIf Esri.ShapeTypeExtensions.IsPolygon(st) Then
                _FeatureType = Topology.FeatureType.Polygon
            Else
                _FeatureType = Topology.FeatureType.Unspecified
            End If
            Features.Clear()
            Features.AddRange(Esri.Shapefile.ReadAllFeatures(FileName))
            Dim prj = Path.ChangeExtension(FileName, ".prj")
            Projection = If(File.Exists(prj), Projections.ProjectionInfo.FromEsriString(File.ReadAllText(prj)), Nothing)
        End Sub

        'all features are held in memory, so there is no file to let go of
        Public Sub Close()
        End Sub

        ''' <summary>Transforms every coordinate from the current projection to NewProj.</summary>
        Public Sub Reproject(NewProj As Projections.ProjectionInfo)
            Dim ct = New CoordinateTransformationFactory().CreateFromCoordinateSystems(Projection.CoordinateSystem, NewProj.CoordinateSystem)
            Dim filter As New TransformFilter With {.Transform = ct.MathTransform}
            For Each f In Features
                f.Geometry.Apply(filter)
                f.Geometry.GeometryChanged()
            Next
            Projection = NewProj
        End Sub

        Public Sub Save()
            SaveAs(Filename, True)
        End Sub

        Public Sub SaveAs(FileName As String, Overwrite As Boolean)
            If Not Overwrite AndAlso File.Exists(FileName) Then Throw New IOException("File exists: " & FileName)
            Esri.Shapefile.WriteAllFeatures(Features, FileName, If(Projection Is Nothing, Nothing, Projection.Wkt))
            _Filename = FileName
        End Sub

        ''' <summary>The attribute table, one row per feature.</summary>
        Public ReadOnly Property DataTable As DataTable
            Get
                ' A new table is built from the features' attributes on every read, with string
                ' columns named after the first feature's attributes. Edits to the returned table
                ' do not reach the features, unlike DotSpatial, where the feature set keeps one
                ' attribute table that edits change.
                Dim dt As New DataTable
                If Features.Count > 0 Then
                    For Each name In Features(0).Attributes.GetNames
                        dt.Columns.Add(name)
                    Next
                End If
                For Each f In Features
                    dt.Rows.Add(f.Attributes.GetValues)
                Next
                Return dt
            End Get
        End Property

        Private Class TransformFilter
            Implements ICoordinateSequenceFilter
            Public Transform As MathTransform

            Public Sub Filter(seq As CoordinateSequence, i As Integer) Implements ICoordinateSequenceFilter.Filter
                Dim p = Transform.Transform(New Double() {seq.GetX(i), seq.GetY(i)})
                seq.SetX(i, p(0))
                seq.SetY(i, p(1))
            End Sub

            Public ReadOnly Property Done As Boolean Implements ICoordinateSequenceFilter.Done
                Get
                    Return False
                End Get
            End Property

            Public ReadOnly Property GeometryChanged As Boolean Implements ICoordinateSequenceFilter.GeometryChanged
                Get
                    Return True
                End Get
            End Property
        End Class
    End Class
End Namespace
