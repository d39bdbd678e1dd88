' Wraps MapWinGIS shapefile layers shown in an AxMap control, so that the rest of the program can
' add, restyle, reorder, persist and inspect them through one object per layer. The shared Add
' method opens a shapefile and brings its projection in line with the shared ProjectProjection,
' reprojecting when needed. It then adds the file to the map, creates the point, polygon or
' polyline subclass that matches the shape type, and gives it the next colour from
' DefaultLayerColor. Each instance holds only the map and the layer handle, so every property
' reads from or writes to the map control directly. Load and Save exchange these settings with an
' INI file under a "Layer_N" section, and subclasses extend both methods with their own keys.
Imports System.IO
Imports WRDB.Common
Imports WRDB.Project
Imports MapWinGIS
Imports AxMapWinGIS


Public Class clsGIS
End Class

''' <summary>
''' Base for the layer types; an instance stores no styling of its own, so several instances built
''' on the same handle all see the same map state.
''' </summary>
Public MustInherit Class clsLayer
    ''' <summary>
    ''' Handle of the layer inside Map, not its position; positions change when layers are moved, so
    ''' the move methods look up the current position from this handle each time.
    ''' </summary>
    Public LayerHandle As Integer
    Friend Map As AxMap

    Friend Sub New(ByVal GisMap As AxMap, ByVal Handle As Integer)
        Map = GisMap
        LayerHandle = Handle
        ' Updates the module-level ShapeFileName each time a layer object is built, so it holds
        ' the file of the most recently constructed layer.
        modGIS.ShapeFileName = ShapeFile(Handle).Filename
    End Sub

    Friend Function ShapeFile(ByVal hdl As Integer) As MapWinGIS.Shapefile
        ShapeFile = Map.GetObject(hdl)
    End Function

    Friend Function ShapeFile() As MapWinGIS.Shapefile
        ShapeFile = Map.GetObject(LayerHandle)
    End Function

    ''' <summary>
    ''' Returns Nothing when the file cannot be opened, the user cancels, reprojection fails or an
    ''' exception occurs; callers must check for it.
    ''' </summary>
    Friend Shared Function Add(ByVal Map As AxMapWinGIS.AxMap, ByVal FileName As String) As clsLayer
        Try
            With Map
                Dim NewMap As New MapWinGIS.Shapefile
                Dim index As New Integer
                Dim layer As clsLayer = Nothing

                If NewMap.Open(FileName) Then
                    ' A file with no projection is added unchanged if the user accepts the
                    ' warning; only Cancel closes it and abandons the add.
                    If String.IsNullOrEmpty(NewMap.Projection) Then
                        If WarningMsg("This shapefile ({0}) has no projection associated with it. Do you want to add it anyway?\n\n" & _
                         "\t\b If you click 'OK', the current map projection will be used for this layer, " & _
                         "which may cause objects to appear in the wrong location." & _
                         "\n\nWe recommend that you use a full-featured GIS program " & _
                         "to assign or convert projections to all shapefiles you intend to view with WRDB.", _
                         Path.GetFileName(FileName)) = DialogResult.Cancel Then
                            NewMap.Close()
                            Return Nothing
                        End If
                    Else
                        ' The first projected layer (or any layer while ProjectProjection is
                        ' empty) sets the project projection, except a WGS84 lat/long file, which
                        ' never becomes the project projection.
                        If (String.IsNullOrEmpty(ProjectProjection) Or .NumLayers = 0) And _
                         Not .IsSameProjection(NewMap.Projection, "+proj=latlong +ellps=WGS84 +datum=WGS84") Then
                            ProjectProjection = NewMap.Projection
                        End If
                        ' The "WRDB Stations" file is reprojected without asking the user; for any
                        ' other file, OK reprojects and Cancel just assigns the project projection
                        ' to the open shapefile.
                        Dim bWRDBStationsShapefile As Boolean = _
                         Path.GetFileNameWithoutExtension(FileName).Equals("WRDB Stations", StringComparison.OrdinalIgnoreCase)
                        If Not String.IsNullOrEmpty(ProjectProjection) AndAlso _
                         Not .IsSameProjection(NewMap.Projection, ProjectProjection) Then
                            If bWRDBStationsShapefile OrElse _
                            WarningMsg("The shapefile is using a different projection than others in this map: {0}. Do you want to reproject it?\n\n" & _
                             "\t\b Click OK to create and load a new reprojected shape file with '-reproject' appended to the name." & _
                             "\n" & _
                             "\t\b Click Cancel to set this shapefile's projection the same as the map projection (which may cause shapes to appear incorrectly).", FileName.Replace("\", "/")) = System.Windows.Forms.DialogResult.OK _
                            Then
                                ' The file is closed before Reproject runs and reopened afterwards
                                ' from FileName, so the layer added below is the reopened file.
                                NewMap.Close()
                                If Not Reproject(Map, FileName, ProjectProjection, bWRDBStationsShapefile) Then Return Nothing
                                NewMap.Open(FileName)
                            Else
                                NewMap.Projection = ProjectProjection
                            End If
                        End If

                        ' Reproject WRDB Stations shapefile if it is in the map with the wrong projection
                        For i As Integer = 0 To .NumLayers - 1
                            If String.Equals(Map.LayerName(Map.LayerHandle(i)), "WRDB Stations", StringComparison.OrdinalIgnoreCase) Then
                                Dim shp As MapWinGIS.Shapefile = Map.GetObject(Map.LayerHandle(i))
                                If Not Map.IsSameProjection(shp.Projection, ProjectProjection) Then
                                    Dim FN As String = shp.Filename
                                    shp.Close()
                                    Map.RemoveLayer(Map.LayerHandle(i))
                                    If Reproject(Map, FN, ProjectProjection, True) Then
                                        Add(Map, FN)
                                    Else
                                        WarningMsg("Unable to reproject WRDB Stations shapefile to new projection.")
                                    End If
                                End If
                            End If
                        Next
                    End If
                    layer = Nothing
                    ' AddLayer's return value is passed to the subclass constructors as the layer
                    ' handle.
                    index = .AddLayer(NewMap, True)
                    ' Codes from the shapefile specification: 1, 8, 11, 18, 21, 28 and 31 are the
                    ' point, multipoint and multipatch family; 5, 15 and 25 are polygons; 3, 13
                    ' and 23 are polylines. No layer object is created for any other code.
                    Select Case NewMap.ShapefileType
                        Case 1, 8, 11, 18, 21, 28, 31
                            layer = New clsLayerPoint(Map, index)
                        Case 5, 15, 25
                            layer = New clsLayerPolygon(Map, index)
                        Case 3, 13, 23
                            layer = New clsLayerPolyline(Map, index)
                    End Select

                    ' The display name is the file name with "-reproject" removed and each word
                    ' capitalised, for example "my-reproject" becomes "My".
                    layer.SetName(StrConv(Path.GetFileNameWithoutExtension(FileName).Replace("-reproject", ""), VbStrConv.ProperCase))

                    ' Finds the highest palette index used by the other shapefile layers, so the
                    ' new layer gets the next colour. Example: layers using palette entries 0 and
                    ' 2 give MaxColorIndex 2, and the new layer gets entry 3. A layer whose colour
                    ' is not in the palette contributes nothing.
                    Dim MaxColorIndex As Integer = -1
                    ' Stops at NumLayers - 2 so the position holding the newly added layer is not
                    ' scanned.
                    For j As Integer = 0 To .NumLayers - 2
                        Dim lh As Integer = .LayerHandle(j)
                        If TypeOf (.GetObject(lh)) Is MapWinGIS.Shapefile Then
                            Dim Shape As MapWinGIS.Shapefile = .GetObject(lh)
                            Dim c As System.Drawing.Color
                            ' Compares each layer by the colour that the styling below sets for
                            ' its type: point colour for points, line colour for polylines, fill
                            ' colour for everything else.
                            Select Case Shape.ShapefileType
                                Case MapWinGIS.ShpfileType.SHP_POINT
                                    c = .ShapeLayerPointColor(lh)
                                Case MapWinGIS.ShpfileType.SHP_POLYLINE
                                    c = .ShapeLayerLineColor(lh)
                                Case Else
                                    c = .ShapeLayerFillColor(lh)
                            End Select
                            For k As Integer = 0 To DefaultLayerColor.Length - 1
                                If DefaultLayerColor(k).ToArgb = c.ToArgb Then
                                    MaxColorIndex = Math.Max(MaxColorIndex, k)
                                    Exit For
                                End If
                            Next
                        End If
                    Next

                    ' Wraps around: if the highest used entry is the last one in the palette, the
                    ' new layer starts again at entry 0.
                    If MaxColorIndex >= DefaultLayerColor.Length - 1 Then MaxColorIndex = -1
                    If TypeOf layer Is clsLayerPoint Then
                        With DirectCast(layer, clsLayerPoint)
                            .PointColor = modGIS.DefaultLayerColor(MaxColorIndex + 1)
                            .PointSize = 10
                            .PointType = MapWinGIS.tkPointType.ptSquare
                        End With
                    ElseIf TypeOf layer Is clsLayerPolygon Then
                        With DirectCast(layer, clsLayerPolygon)
                            .Filled = True
                            .FillColor = modGIS.DefaultLayerColor(MaxColorIndex + 1)
                            .LineColor = System.Drawing.Color.Black
                            .FillStipple = MapWinGIS.tkFillStipple.fsNone
                        End With
                    Else
                        With DirectCast(layer, clsLayerPolyline)
                            .LineColor = modGIS.DefaultLayerColor(MaxColorIndex + 1)
                            .LineWidth = 1
                        End With
                    End If
                    Return layer
                Else
                    WarningMsg("Unable to open shapefile: " & FileName)
                    Return Nothing
                End If
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a fresh wrapper for a layer already on the map, chosen by position; it uses the same
    ''' shape-type grouping as Add but does not touch styling, name or projection.
    ''' </summary>
    Public Shared Function Reset(ByVal Map As AxMapWinGIS.AxMap, ByVal LayerPosition As Integer) As clsLayer
        Try
            Dim Layer As clsLayer = Nothing
            Dim Handle As Integer = Map.LayerHandle(LayerPosition)
            Dim shp As MapWinGIS.Shapefile = Map.GetObject(Handle)
            Select Case shp.ShapefileType
                Case ShpfileType.SHP_POINT, ShpfileType.SHP_MULTIPOINT, ShpfileType.SHP_POINTM, ShpfileType.SHP_POINTZ, _
                 ShpfileType.SHP_MULTIPOINTM, ShpfileType.SHP_MULTIPOINTZ, ShpfileType.SHP_MULTIPATCH
                    Layer = New clsLayerPoint(Map, Handle)
                Case ShpfileType.SHP_POLYGON, ShpfileType.SHP_POLYGONM, ShpfileType.SHP_POLYGONZ
                    Layer = New clsLayerPolygon(Map, Handle)
                Case ShpfileType.SHP_POLYLINE, ShpfileType.SHP_POLYLINEM, ShpfileType.SHP_POLYLINEZ
                    Layer = New clsLayerPolyline(Map, Handle)
            End Select
            Return Layer
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Matches names case-insensitively and wraps the first match in position order; returns
    ''' Nothing when no layer has that name.
    ''' </summary>
    Public Shared Function Reset(ByVal Map As AxMapWinGIS.AxMap, ByVal LayerName As String) As clsLayer
        For i As Integer = 0 To Map.NumLayers - 1
            Dim Handle As Integer = Map.LayerHandle(i)
            If Map.LayerName(Handle).ToUpper = LayerName.ToUpper Then
                Return Clslayer.Reset(Map, i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies only to plain SHP_POLYGON layers. Walking positions downward, the layer is moved to
    ''' each lower position that holds a non-polygon layer, so it ends at the lowest such position
    ''' and those layers now sit above it in position order.
    ''' </summary>
    Friend Sub MoveBelowPolylineLayers()
        Try
            If ShapeFile(LayerHandle).ShapefileType <> MapWinGIS.ShpfileType.SHP_POLYGON Then Exit Sub
            With Map
                For i As Integer = .LayerPosition(LayerHandle) - 1 To 0 Step -1
                    If ShapeFile(.LayerHandle(i)).ShapefileType <> MapWinGIS.ShpfileType.SHP_POLYGON Then
                        ' The current position is looked up again on each move because every
                        ' MoveLayer call changes it.
                        .MoveLayer(.LayerPosition(LayerHandle), i)
                    End If
                Next
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Friend Sub MoveDown()
        With Map
            .MoveLayerDown(.LayerPosition(LayerHandle))
        End With
    End Sub

    Friend Sub MoveTop()
        With Map
            .MoveLayerTop(.LayerPosition(LayerHandle))
        End With
    End Sub

    Friend Sub MoveUp()
        With Map
            .MoveLayerUp(.LayerPosition(LayerHandle))
        End With
    End Sub

    Friend Sub Remove()
        With Map
            .RemoveLayer(LayerHandle)
        End With
    End Sub

    Friend Property Visible() As Boolean
        Get
            Return Map.LayerVisible(LayerHandle)
        End Get
        Set(ByVal Value As Boolean)
            Map.LayerVisible(LayerHandle) = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Name property, this does not refresh the layer list on GISForm.
    ''' </summary>
    Friend Sub SetName(ByVal Name As String)
        Map.LayerName(LayerHandle) = Name
    End Sub

    ''' <summary>
    ''' Keys are read from the "Layer_" &amp; LayerNum section; a missing name becomes "Unknown" and
    ''' a missing visibility becomes visible.
    ''' </summary>
    Friend Overridable Sub Load(ByVal IniFile As clsWRDBIniFile, ByVal LayerNum As Integer)
        With IniFile
            SetName(.GetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapLayerName, "Unknown"))
            Visible = CBool(.GetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.Visible, "True"))
        End With
    End Sub

    Friend Overridable Sub Save(ByVal IniFile As clsWRDBIniFile, ByVal LayerNum As Integer)
        With IniFile
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapShapeFile, FileName)
            ' Stores a path relative to the INI file's own directory next to the absolute one.
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapShapeFileRelative, GetRelativePath(Path.GetDirectoryName(.FileName), FileName))
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapLayerName, Name)
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.Visible, Visible.ToString)
        End With
    End Sub

    <System.ComponentModel.Category("(General)"), _
     System.ComponentModel.Description("Layer name."), _
     System.ComponentModel.DisplayName("(Name)")> _
    Public Property Name() As String
        Get
            Return Map.LayerName(LayerHandle)
        End Get
        Set(ByVal Value As String)
            Map.LayerName(LayerHandle) = Value
            ' Keeps the form's layer list in step with names edited through the property grid.
            If GISForm IsNot Nothing Then GISForm.RefreshLayerList()
        End Set
    End Property

    <System.ComponentModel.Category("(General)"), _
     System.ComponentModel.ReadOnly(True), _
     System.ComponentModel.Description("Shape file name."), _
     System.ComponentModel.DisplayName("File Name")> _
    Public ReadOnly Property FileName() As String
        Get
            Dim shp As MapWinGIS.Shapefile = Map.GetObject(LayerHandle)
            ' Returns an empty string when the handle no longer refers to an object on the map.
            If shp Is Nothing Then Return ""
            Return shp.Filename
        End Get
    End Property

    <System.ComponentModel.Category("Data File Mapping"), _
     System.ComponentModel.ReadOnly(True), _
     System.ComponentModel.Description("Data file name."), _
     System.ComponentModel.DisplayName("File Name")> _
    Public Property DataFile() As String
        Get
            ' LayerKey holds "datafile;field". For example, "flow.csv;Q" gives DataFile "flow.csv"
            ' and DataField "Q", and an empty part reads as "Not used".
            Dim Strings() As String = Map.LayerKey(LayerHandle).Split(CChar(";"))
            If Strings.Length >= 1 AndAlso Not String.IsNullOrEmpty(Strings(0)) Then
                Return Strings(0)
            Else
                Return "Not used"
            End If
        End Get
        Set(value As String)
            ' Keeps the field part when it exists; with no ";" in the key, the result is value &
            ' ";", so the field part is empty.
            Dim Strings() As String = Map.LayerKey(LayerHandle).Split(CChar(";"))
            If Strings.Length >= 2 Then
                Map.LayerKey(LayerHandle) = value & ";" & Strings(1)
            Else
                Map.LayerKey(LayerHandle) = value & ";"
            End If
        End Set
    End Property


    <System.ComponentModel.Category("Data File Mapping"), _
     System.ComponentModel.ReadOnly(True), _
     System.ComponentModel.Description("Data file name."), _
     System.ComponentModel.DisplayName("Field Name")> _
     Public Property DataField() As String
        Get
            Dim Strings() As String = Map.LayerKey(LayerHandle).Split(CChar(";"))
            If Strings.Length >= 2 AndAlso Not String.IsNullOrEmpty(Strings(1)) Then
                Return Strings(1)
            Else
                Return "Not used"
            End If
        End Get
        Set(value As String)
            ' Split always returns at least one element, so the data-file part is kept and only
            ' the text after the first ";" is replaced.
            Dim Strings() As String = Map.LayerKey(LayerHandle).Split(CChar(";"))
            If Strings.Length >= 1 Then
                Map.LayerKey(LayerHandle) = Strings(0) & ";" & value
            Else
                Map.LayerKey(LayerHandle) = ";" & value
            End If
        End Set
    End Property
End Class

Public Class clsLayerPoint
    Inherits clsLayer
    Friend Sub New(ByVal GisMap As AxMap, ByVal Handle As Integer)
        MyBase.New(GisMap, Handle)
    End Sub

    Friend Overrides Sub Load(ByVal IniFile As clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Load(IniFile, LayerNum)
        With IniFile
            Dim ColorName As String = .GetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapPointColor, "Unknown")
            Dim Argb As Integer
            ' Save writes Color.Name, which is a colour name such as "Red" for named colours and
            ' hexadecimal ARGB text such as "ff336699" otherwise. A name that is not a known
            ' colour and parses as hexadecimal is rebuilt with FromArgb; anything else goes to
            ' FromName.
            PointColor = If(Not Color.FromName(ColorName).IsKnownColor AndAlso Integer.TryParse(ColorName, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, Argb), Color.FromArgb(Argb), Color.FromName(ColorName))
            PointSize = CSng(.GetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapPointSize, "10"))
            ' The point type is stored as its enum member name; a missing key falls back to
            ' ptSquare.
            PointType = CType([Enum].Parse(GetType(MapWinGIS.tkPointType), .GetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapPointType, MapWinGIS.tkPointType.ptSquare.ToString)), MapWinGIS.tkPointType)
        End With
    End Sub

    Friend Overrides Sub Save(ByVal IniFile As clsWRDBIniFile, ByVal LayerNum As Integer)
        MyBase.Save(IniFile, LayerNum)
        With IniFile
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapPointColor, PointColor.Name)
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapPointSize, PointSize.ToString)
            .SetKey("Layer_" & LayerNum, clsWRDBIniFile.enumKey.MapPointType, PointType.ToString)
        End With
    End Sub

    <System.ComponentModel.Category("Point Settings"), _
     System.ComponentModel.Description("Point color."), _
     System.ComponentModel.DisplayName("Color")> _
    Public Property PointColor() As Color
        Get
            Return Map.ShapeLayerPointColor(LayerHandle)
        End Get
        Set(ByVal Value As Color)
            ' The value goes through modGIS.MapColor before it reaches the map, so the getter can
            ' return a different value from the one that was set.
            Map.ShapeLayerPointColor(LayerHandle) = modGIS.MapColor(Value)
        End Set
    End Property

    <System.ComponentModel.Category("Point Settings"), _
     System.ComponentModel.Description("Point size."), _
     System.ComponentModel.DisplayName("Size")> _
    Public Property PointSize() As Single
        Get
            Return Map.ShapeLayerPointSize(LayerHandle)
        End Get
        Set(ByVal Value As Single)
            Map.ShapeLayerPointSize(LayerHandle) = Value
        End Set
    End Property

    <System.ComponentModel.Category("Point Settings"), _
     System.ComponentModel.Description("Point type."), _
     System.ComponentModel.DisplayName("Type")> _
    Public Property PointType() As MapWinGIS.tkPointType
        Get
            Return Map.ShapeLayerPointType(LayerHandle)
        End Get
        Set(ByVal Value As MapWinGIS.tkPointType)
            Map.ShapeLayerPointType(LayerHandle) = Value
        End Set
    End Property

End Class
