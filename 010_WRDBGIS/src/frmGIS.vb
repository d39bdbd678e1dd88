Imports System.IO
Imports DotSpatial.Data
Imports DotSpatial.Symbology
Imports DotSpatial.Topology

''' <summary>
''' Map window: a layer list (top of the list is drawn last), a property grid on the selected layer, and the
''' layer menu actions. Started by modGIS.Main and by the graph program (Tools > GIS).
''' </summary>
Public Class frmGIS

    Private Refreshing As Boolean

    ''' <param name="FileName">Both callers pass ""; nothing reads it.</param>
    ''' <param name="FromGraph">True when opened from the graph program (Tools > GIS); nothing reads it.</param>
    Public Sub New(ByVal FileName As String, ByVal FromGraph As Boolean)
        InitializeComponent()
    End Sub

    Private Sub frmGIS_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        GISForm = Me
    End Sub

    Private Sub frmGIS_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        GISForm = Nothing
    End Sub

    'list position k shows layer Count-1-k, so the top layer is first
    Private Function LayerIndex(ByVal ListIndex As Integer) As Integer
        Return Map.Layers.Count - 1 - ListIndex
    End Function

    Friend ReadOnly Property SelectedLayer As clsLayer
        Get
            Return TryCast(PropertyGrid1.SelectedObject, clsLayer)
        End Get
    End Property

    ''' <summary>
    ''' Fill the layer list from the map, keeping the selected layer selected.
    ''' </summary>
    Friend Sub RefreshLayerList()
        Refreshing = True
        With lstLayers
            .BeginUpdate()
            .Items.Clear()
            For n = Map.Layers.Count - 1 To 0 Step -1
                .Items.Add(Map.Layers(n).LegendText, Map.Layers(n).IsVisible)
            Next
            .EndUpdate()
            If SelectedLayer IsNot Nothing Then .SelectedIndex = LayerIndex(Map.Layers.IndexOf(SelectedLayer.Layer))
        End With
        Refreshing = False
        Map.Refresh()
    End Sub

    Private Sub lstLayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstLayers.SelectedIndexChanged
        If Refreshing Then Exit Sub
        PropertyGrid1.SelectedObject = If(lstLayers.SelectedIndex = -1, Nothing, clsLayer.Reset(Map, LayerIndex(lstLayers.SelectedIndex)))
    End Sub

    Private Sub lstLayers_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstLayers.ItemCheck
        If Refreshing Then Exit Sub
        clsLayer.Reset(Map, LayerIndex(e.Index)).Visible = (e.NewValue = CheckState.Checked)
        Map.Refresh()
    End Sub

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        Map.Refresh()
    End Sub

    ''' <summary>
    ''' Add a shapefile as a new top layer; polygon layers go below line and point layers. The first layer sets
    ''' the map projection; a file in another projection may be reprojected to it (as "name-reproject.shp").
    ''' </summary>
    Friend Function AddLayer(ByVal ShapeFile As String) As clsLayer
        Dim sf As New Shapefile
        sf.Open(ShapeFile)
        If Map.Layers.Count = 0 Then
            ProjectProjection = sf.Projection
        ElseIf sf.Projection IsNot Nothing AndAlso ProjectProjection IsNot Nothing AndAlso Not sf.Projection.Equals(ProjectProjection) Then
            If WarningMsg("The shapefile '{0}' has a different projection than the map.\n\nPress OK to reproject it to the map's projection (a new file is created), or Cancel to add it as is.", ShapeFile.Replace("\", "/")) = DialogResult.OK Then
                Reproject(Map, ShapeFile, ProjectProjection, False)
                sf = New Shapefile
                sf.Open(ShapeFile)
            End If
        End If
        Map.Layers.Add(New FeatureLayer(sf))
        Dim lyr As clsLayer = clsLayer.Reset(Map, Map.Layers.Count - 1)
        lyr.MoveBelowPolylineLayers()
        RefreshLayerList()
        Return lyr
    End Function

    ''' <summary>
    ''' Save every layer's file and symbology in the program's settings file (sections Layer_0 .. Layer_n, bottom
    ''' first). Layers saved before and now gone lose their path key, so they are not loaded again.
    ''' </summary>
    Friend Sub SaveLayers()
        Dim ini As New WRDB.Project.clsWRDBIniFile
        For Each Section As String In ini.GetSectionNames.FindAll(Function(s) s.StartsWith("Layer_"))
            ini.DeleteKey(Section, WRDB.Project.clsWRDBIniFile.enumKey.keyMapLayerPath.ToString)
        Next
        For n = 0 To Map.Layers.Count - 1
            clsLayer.Reset(Map, n).Save(ini, n)
        Next
        ini.Save()
    End Sub

    ''' <summary>
    ''' Replace the map's layers with those saved in the program's settings file; a moved shapefile is looked for
    ''' by its path relative to the settings file, then in the settings file's folder.
    ''' </summary>
    Friend Sub LoadLayers()
        Dim ini As New WRDB.Project.clsWRDBIniFile
        PropertyGrid1.SelectedObject = Nothing
        While Map.Layers.Count > 0
            clsLayer.Reset(Map, 0).Remove()
        End While
        Dim n As Integer = 0
        Do
            Dim Section As String = "Layer_" & n
            Dim ShapeFile As String = ini.GetKey(Section, WRDB.Project.clsWRDBIniFile.enumKey.keyMapLayerPath, "")
            If ShapeFile = "" Then Exit Do
            ShapeFile = FindFile(ShapeFile, Path.GetDirectoryName(ini.FileName), ini.GetKey(Section, WRDB.Project.clsWRDBIniFile.enumKey.keyMapLayerRelativePath, ""))
            If ShapeFile <> "" Then
                Dim sf As New Shapefile
                sf.Open(ShapeFile)
                If Map.Layers.Count = 0 Then ProjectProjection = sf.Projection
                Map.Layers.Add(New FeatureLayer(sf))
                Dim lyr As clsLayer = clsLayer.Reset(Map, Map.Layers.Count - 1)
                lyr.Load(ini, n)
                lyr.SetName(ini.GetKey(Section, WRDB.Project.clsWRDBIniFile.enumKey.keyMapLayerName, lyr.Name))
            End If
            n += 1
        Loop
        RefreshLayerList()
    End Sub

    Private Sub mnuFileAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileAdd.Click
        Using dlg As New OpenFileDialog With {.Filter = "Shapefiles (*.shp)|*.shp|All files|*.*", .Title = "Add Layer"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Try
                PropertyGrid1.SelectedObject = AddLayer(dlg.FileName)
                RefreshLayerList()
            Catch ex As Exception
                ErrorMsg("Unable to add the layer.", ex)
            End Try
        End Using
    End Sub

    Private Sub mnuFileLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileLoad.Click
        Try
            LoadLayers()
        Catch ex As Exception
            ErrorMsg("Unable to load the layer settings.", ex)
        End Try
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileSave.Click
        Try
            SaveLayers()
        Catch ex As Exception
            ErrorMsg("Unable to save the layer settings.", ex)
        End Try
    End Sub

    Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileClose.Click
        Close()
    End Sub

    Private Sub mnuLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuLayerRemove.Click, mnuLayerUp.Click, mnuLayerDown.Click, mnuLayerTop.Click
        Dim lyr As clsLayer = SelectedLayer
        If lyr Is Nothing Then Exit Sub
        If sender Is mnuLayerRemove Then
            PropertyGrid1.SelectedObject = Nothing
            lyr.Remove()
        ElseIf sender Is mnuLayerUp Then
            lyr.MoveUp()
        ElseIf sender Is mnuLayerDown Then
            lyr.MoveDown()
        Else
            lyr.MoveTop()
        End If
        RefreshLayerList()
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp.Click
        ShowHelp()
    End Sub

End Class
