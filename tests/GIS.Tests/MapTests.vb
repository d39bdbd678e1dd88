Imports System.IO
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports DotSpatial.Symbology
Imports Xunit
Imports Esri = NetTopologySuite.IO.Esri

''' <summary>
''' The map window's jobs on shapefiles made here: three layers in UTM zone 17N, and one point file in WGS 84.
''' </summary>
<Collection("GIS")>
Public Class MapTests
    Implements IDisposable

    ''' <summary>
    ''' ESRI-style WKT written as each shapefile's .prj: "gages" gets geographic coordinates in
    ''' degrees, and the other three get UTM zone 17N in metres.
    ''' </summary>
    Const WGS84 As String = "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]"
    Const UTM17 As String = "PROJCS[""WGS_1984_UTM_Zone_17N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",-81.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own temporary folder and
    ''' settings folder; the GUID keeps parallel or leftover runs apart.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath, "wrdbgis_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Forms As New List(Of Form)

    Public Sub New()
        ' The shp subfolder must exist before Write saves shapefiles into it.
        Directory.CreateDirectory(Path.Combine(Dir, "shp"))
        'the program's settings file (which keeps the layer settings) goes to Dir/config/<app>/
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Dir, "config"))
        ' All three UTM layers lie within one 6 km by 5 km area, so they overlap on one map; the
        ' gages point is given as longitude X and latitude Y.
        Dim gf As New GeometryFactory
        Write("stations", UTM17, gf.CreatePoint(New Coordinate(361000, 3735000)), gf.CreatePoint(New Coordinate(362000, 3736000)))
        Write("streams", UTM17, gf.CreateLineString({New Coordinate(360000, 3734000), New Coordinate(364000, 3737000)}))
        ' The ring repeats its first coordinate as its last, which makes it a closed triangle.
        Write("basins", UTM17, gf.CreatePolygon({New Coordinate(359000, 3733000), New Coordinate(365000, 3733000), New Coordinate(365000, 3738000), New Coordinate(359000, 3733000)}))
        Write("gages", WGS84, gf.CreatePoint(New Coordinate(-82.5, 33.75)))
    End Sub

    Private Sub Write(Name As String, Prj As String, ParamArray Geometries() As Geometry)
        ' The attributes are numbered from 1 by feature index, so "stations" gets features ID 1
        ' and 2, named "stations1" and "stations2".
        Dim features = Geometries.Select(Function(g, i) New Feature(g, New AttributesTable From {{"ID", i + 1}, {"NAME", Name & (i + 1)}})).ToList
        Esri.Shapefile.WriteAllFeatures(features, ShpPath(Name), Prj)
    End Sub

    Private Function ShpPath(Name As String) As String
        Return Path.Combine(Dir, "shp", Name & ".shp")
    End Function

    Private Function NewForm() As frmGIS
        ' Show creates the form's handle and controls before any layer is added; each form is
        ' recorded so Dispose can close it.
        Dim f As New frmGIS("", False)
        f.Show()
        Forms.Add(f)
        Return f
    End Function

    Private Shared Function ListItems(f As frmGIS) As String()
        Return f.lstLayers.Items.Cast(Of Object).Select(Function(x) x.ToString).ToArray
    End Function

    ''' <summary>
    ''' Forms are closed before the folder is deleted; a failed delete is ignored so cleanup cannot
    ''' fail a test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Forms
            f.Close()
            f.Dispose()
        Next
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub AddThreeLayersPolygonsGoBelowLines()
        Dim f = NewForm()
        f.AddLayer(ShpPath("stations"))
        f.AddLayer(ShpPath("streams"))
        Dim poly = f.AddLayer(ShpPath("basins"))
        Assert.IsType(Of clsLayerPolygon)(poly)
        ' Each new layer is listed at the top except the polygon layer, which goes to the bottom
        ' even though it was added last.
        Assert.Equal({"streams", "stations", "basins"}, ListItems(f))
        'move and remove through the layer menu's calls
        poly.MoveTop()
        ' The list is rebuilt after each move or removal, so the assertions read the map's new
        ' order.
        f.RefreshLayerList()
        Assert.Equal({"basins", "streams", "stations"}, ListItems(f))
        ' "STATIONS" finds the layer named "stations", so Reset matches names regardless of case.
        clsLayer.Reset(f.Map, "STATIONS").MoveUp()
        f.RefreshLayerList()
        Assert.Equal({"basins", "stations", "streams"}, ListItems(f))
        clsLayer.Reset(f.Map, "streams").Remove()
        f.RefreshLayerList()
        Assert.Equal({"basins", "stations"}, ListItems(f))
    End Sub

    <Fact>
    Public Sub PropertyChangesAndRename()
        Dim f = NewForm()
        Dim pts = CType(f.AddLayer(ShpPath("stations")), clsLayerPoint)
        pts.PointColor = Color.Red
        pts.PointSize = 12
        pts.PointType = PointShape.Diamond
        Assert.Equal(Color.Red, pts.PointColor)
        Assert.Equal(12.0F, pts.PointSize)
        Assert.Equal(PointShape.Diamond, pts.PointType)
        Dim poly = CType(f.AddLayer(ShpPath("basins")), clsLayerPolygon)
        poly.LineColor = Color.Navy
        poly.LineWidth = 3
        poly.FillColor = Color.Yellow
        poly.FillOpacity = 0.5
        Assert.Equal(Color.Navy, poly.LineColor)
        Assert.Equal(3.0F, poly.LineWidth)
        Assert.Equal(0.5F, poly.FillOpacity)
        ' Turning Filled off and back on must bring back the fill colour set earlier, as the check
        ' on FillColor shows.
        poly.Filled = False
        Assert.False(poly.Filled)
        poly.Filled = True
        Assert.Equal(Color.Yellow, poly.FillColor)
        'a rename through the grid's property updates the list
        pts.Name = "Monitoring Stations"
        ' This rename shows in the list without a RefreshLayerList call.
        Assert.Equal({"Monitoring Stations", "basins"}, ListItems(f))
    End Sub

    <Fact>
    Public Sub SaveAndLoadLayerSettings()
        Dim f = NewForm()
        Dim pts = CType(f.AddLayer(ShpPath("stations")), clsLayerPoint)
        Dim lines = CType(f.AddLayer(ShpPath("streams")), clsLayerPolyline)
        Dim poly = CType(f.AddLayer(ShpPath("basins")), clsLayerPolygon)
        pts.PointColor = Color.Red : pts.PointSize = 12 : pts.PointType = PointShape.Triangle : pts.Name = "Stations"
        lines.LineColor = Color.Blue : lines.LineWidth = 2 : lines.LinePattern = Drawing2D.DashStyle.Dash
        poly.FillColor = Color.Yellow : poly.FillOpacity = 0.25 : poly.Visible = False
        ' SaveLayers writes the settings file under XDG_CONFIG_HOME; the second form reads the
        ' same file, so the two forms share nothing else.
        f.SaveLayers()
        f.Close()

        Dim g = NewForm()
        g.LoadLayers()
        ' The order, the new name "Stations" and each property come back from the saved settings
        ' alone.
        Assert.Equal({"streams", "Stations", "basins"}, ListItems(g))
        Dim pts2 = CType(clsLayer.Reset(g.Map, "Stations"), clsLayerPoint)
        Assert.Equal({Color.Red, 12.0F, PointShape.Triangle}, {CObj(pts2.PointColor), pts2.PointSize, pts2.PointType})
        Dim lines2 = CType(clsLayer.Reset(g.Map, "streams"), clsLayerPolyline)
        Assert.Equal({Color.Blue, 2.0F, Drawing2D.DashStyle.Dash}, {CObj(lines2.LineColor), lines2.LineWidth, lines2.LinePattern})
        Dim poly2 = CType(clsLayer.Reset(g.Map, "basins"), clsLayerPolygon)
        Assert.Equal({Color.Yellow, 0.25F, False}, {CObj(poly2.FillColor), poly2.FillOpacity, poly2.Visible})
        Assert.Equal(ShpPath("basins"), poly2.FileName)
    End Sub

    <Fact>
    Public Sub MovedShapefileFoundByRelativePath()
        Dim f = NewForm()
        f.AddLayer(ShpPath("streams"))
        f.SaveLayers()
        f.Close()
        Dim moved = Dir & "_moved"
        ' The whole folder, with both the settings and the shapefiles, moves together, so the
        ' saved absolute path no longer exists.
        Directory.Move(Dir, moved)
        Try
            ' The settings folder now lies inside the moved folder, so the new form reads the
            ' moved settings.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(moved, "config"))
            Dim g = NewForm()
            g.LoadLayers()
            Assert.Equal(Path.Combine(moved, "shp", "streams.shp"), clsLayer.Reset(g.Map, 0).FileName)
        Finally
            ' The folder is moved back even when an assertion fails, so Dispose deletes the right
            ' folder.
            Directory.Move(moved, Dir)
        End Try
    End Sub

    <Fact>
    Public Sub ReprojectWritesNewFileInMapProjection()
        Dim f = NewForm()
        f.AddLayer(ShpPath("stations"))
        Dim file As String = ShpPath("gages")
        ' The file name is updated in place to the new "-reproject" file, which is in the map's
        ' projection taken from the UTM stations layer.
        Assert.True(Reproject(f.Map, file, ProjectProjection, False))
        Assert.Equal(ShpPath("gages-reproject"), file)
        Assert.Contains("UTM_Zone_17N", IO.File.ReadAllText(Path.ChangeExtension(file, ".prj")))
        Dim p = Esri.Shapefile.ReadAllFeatures(file)(0).Geometry.Coordinate
        'UTM 17N of 82.5 W, 33.75 N, from the Krueger series
        Assert.InRange(p.X, 361067.64, 361067.66)
        Assert.InRange(p.Y, 3735447.54, 3735447.56)
        'the original is left as it was
        Assert.Equal(-82.5, Esri.Shapefile.ReadAllFeatures(ShpPath("gages"))(0).Geometry.Coordinate.X)
    End Sub

End Class
