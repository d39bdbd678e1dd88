Imports System.IO
Imports System.Runtime.InteropServices
Imports DotSpatial.Projections
Imports DotSpatial.Data
Imports DotSpatial.Controls
Imports DotSpatial.Symbology
Imports System

''' <summary>
''' Shared state for the GIS form and its helpers.
''' </summary>
Public Module modGIS
    ''' <summary>
    ''' Holds 1400 colors, indexes 0 to 1399.
    ''' </summary>
    Public DefaultLayerColor(1399) As Color
    Friend WRDBStationTypes As New List(Of String)
    Public ProjectProjection As ProjectionInfo
    Friend GISForm As frmGIS
    ''' <summary>
    ''' Temporary files go to a WRDB folder under the user's temp directory.
    ''' </summary>
    Friend ShapeFileName As String, TempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\WRDB"
    Friend WRDBProject As Project.clsProject
    Friend ActiveTableName As String
    Friend TempData As String
    Friend Const REGAPP As String = "WRDBGIS"
    Friend GroupFileName As String = ""
    Friend StationList As New List(Of String)

    <DllImport("gdi32.dll", EntryPoint:="BitBlt")> _
    Friend Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, _
                           ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Reproject a shape file.
    ''' </summary>
    ''' <param name="Map">Map control to be used for reprojecting.</param>
    ''' <param name="ShapeFileName">Orginal shape file name that is to be reprojected.</param>
    ''' <param name="NewProj">New projection.</param>
    ''' <param name="ReplaceOrig">True=Replace original with re-projected data, False= create new shape file named "<ShapeFileName>-reproject.shp".</param>
    ''' <returns>True=Success, False=Failed.</returns>
    Public Function Reproject(ByVal Map As Map, ByRef ShapeFileName As String, _
                              ByVal NewProj As ProjectionInfo, ByVal ReplaceOrig As Boolean) As Boolean

        ' Nothing is written when the file has no features or already uses NewProj. The function
        ' returns True on every path, and errors from opening or saving propagate as exceptions.
        Dim sf As New Shapefile
        sf.Open(ShapeFileName)

        With sf
            If .Features.Count > 0 And Not .Projection.Equals(NewProj) Then
                'Reproject file (path and file name will remain constant)
                Dim TargetFileName As String = Path.Combine(Path.GetDirectoryName(.Filename), Path.GetFileNameWithoutExtension(.Filename) & "-reproject.shp")
                ' An earlier target is removed with all its sidecar files so that SaveAs starts
                ' fresh.
                If My.Computer.FileSystem.FileExists(TargetFileName) Then DeleteShapeFiles(TargetFileName)
                Dim OldProj As ProjectionInfo = .Projection
                .Close()
                sf.Reproject(NewProj)
                ' True overwrites the original files in place.
                If ReplaceOrig = True Then
                    'Make the change permanet.
                    sf.Save()
                Else
                    'Save data to new file
                    sf.SaveAs(TargetFileName, True)
                    ShapeFileName = TargetFileName
                End If
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Return the shape file from a particular map layer.
    ''' </summary>
    ''' <param name="GISMap">Map to be searched.</param>
    ''' <param name="LayerName">Label in map legend name that must match.</param>
    ''' <returns>Correct shape file if found; Nothing otherwise.</returns>
    Friend Function GetShapeFile(ByVal GISMap As Map, ByVal LayerName As String) As Shapefile
        ' Every layer is converted to FeatureLayer during enumeration, so a layer of another kind
        ' throws. The first exact, case-sensitive LegendText match wins.
        For Each Layer As FeatureLayer In GISMap.Layers
            If Layer.LegendText = LayerName Then Return CType(Layer.DataSet, Shapefile)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Return the shape file associated with a particular layer.
    ''' </summary>
    ''' <param name="GISMap">Map control containing layers.</param>
    ''' <param name="LayerPosition">Ordinal positions starting at 0..n-1.</param>
    ''' <returns>Corresponding shape file.</returns>
    Friend Function GetShapeFile(ByVal GISMap As Map, ByVal LayerPosition As Integer) As Shapefile
        ' There is no bounds check; a position outside 0..n-1 throws.
        Return CType(GISMap.Layers(LayerPosition).DataSet, Shapefile)
    End Function

    ''' <summary>
    ''' Find the position of a specific layer within a map display using the layer name.
    ''' </summary>
    ''' <param name="GISMap">Map containing all of the layers.</param>
    ''' <param name="LayerName">Name of layer to find.</param>
    ''' <returns>Positional index (0..n-1) for the named layer.</returns>
    Friend Function GetLayerIndex(ByVal GISMap As Map, ByVal LayerName As String) As Integer
        For Each Layer As FeatureLayer In GISMap.Layers
            ' Returns the index of the first layer whose legend text matches.
            If Layer.LegendText = LayerName Then Return GISMap.Layers.IndexOf(Layer)
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Find the appropriate layer using the layer name.
    ''' </summary>
    ''' <param name="GISMap">Map containing all of the layers.</param>
    ''' <param name="LayerName">Name of layer to find.</param>
    ''' <returns>Layer if found; null otherwise.</returns>
    Friend Function GetLayer(ByVal GISMap As Map, ByVal LayerName As String) As FeatureLayer
        For Each Layer As FeatureLayer In GISMap.Layers
            If Layer.LegendText = LayerName Then Return Layer
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Return the table column index that matches the desired fielded name.
    ''' </summary>
    ''' <param name="sf">Shape file containing the DataTable (attribute data).</param>
    ''' <param name="FieldName">Field name to be found.</param>
    ''' <returns>-1 if not found; otherwize 0..n-1 index.</returns>
    Friend Function GetFieldIndex(ByVal sf As Shapefile, ByVal FieldName As String)
        Dim Col As DataColumn
        For Each Col In sf.DataTable.Columns
            ' The match ignores case, e.g. "station_id" finds the column "STATION_ID".
            If Col.ColumnName.ToUpper.Equals(FieldName.ToUpper) Then Return sf.DataTable.Columns.IndexOf(Col)
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Delete all files associated with a shape file.
    ''' </summary>
    ''' <param name="ShapeFileName">Name of shape file (.shp file type).</param>
    Friend Sub DeleteShapeFiles(ByVal ShapeFileName As String)
        ' Every file in the folder with the same base name is deleted whatever its extension, e.g.
        ' roads.shp, roads.dbf, roads.shx and roads.prj.
        For Each FileName As String In My.Computer.FileSystem.GetFiles(Path.GetDirectoryName(ShapeFileName), FileIO.SearchOption.SearchTopLevelOnly, Path.GetFileNameWithoutExtension(ShapeFileName) & ".*")
            My.Computer.FileSystem.DeleteFile(FileName)
        Next
    End Sub

    ''' <summary>
    ''' Finds a disk file; if not found the user is prompted to locate the desired file.
    ''' </summary>
    ''' <param name="FullFilePath">Complete path with file name.</param>
    ''' <param name="BaseDirectory">Default directory of FullFilePath is returned as long as FullFilePath does not exist.</param>
    ''' <param name="RelativeFilePath">Relative path included the file name that is relative to the BaseDirectory.</param>
    ''' <returns>Returns discovered file name (full path with file name) or empty string should no file be discovered.</returns>
    Friend Function FindFile(ByVal FullFilePath As String, Optional ByVal BaseDirectory As String = "", Optional ByVal RelativeFilePath As String = "") As String
        Dim OrigPath As String = "", RelPath As String = "", LocalPath As String = ""
        Dim FileCount As Integer = 0, Temp As String, Index As Integer
        ' Static keeps the value across calls for the life of the process.
        Static DontDisplay As Boolean = False 'Display File Not Found Window or not

        'Search original location as it could be a perfect match.
        If FullFilePath <> "" And My.Computer.FileSystem.FileExists(FullFilePath) Then
            OrigPath = FullFilePath
            FileCount += 1
        End If

        'Search BaseDirectory
        Temp = ""
        If BaseDirectory <> "" AndAlso My.Computer.FileSystem.DirectoryExists(BaseDirectory) Then
            ' This changes the process-wide current directory so that GetFullPath resolves
            ' RelativeFilePath against BaseDirectory. The change remains after the call returns.
            My.Computer.FileSystem.CurrentDirectory = BaseDirectory
            If RelativeFilePath <> "" Then
                'Search Relative Path
                Temp = Path.GetFullPath(RelativeFilePath)
                If My.Computer.FileSystem.FileExists(Temp) Then RelPath = Temp : FileCount += 1
            End If
            'Search Local Directory 
            Temp = Path.GetFullPath(BaseDirectory & "\" & Path.GetFileName(FullFilePath))
            If My.Computer.FileSystem.FileExists(Temp) Then LocalPath = Temp : FileCount += 1
            'No bogus answer for when file found same place in different ways
            If RelPath <> "" AndAlso RelPath = LocalPath Then RelPath = "" : FileCount -= 1
            If OrigPath <> "" AndAlso OrigPath = LocalPath Then OrigPath = "" : FileCount -= 1
            If RelPath <> "" AndAlso RelPath = OrigPath Then RelPath = "" : FileCount -= 1
        End If
        ' Order must match the option button and text box arrays below: original, relative, local.
        Dim FileNames() As String = {OrigPath, RelPath, LocalPath}

        ' The first non-empty candidate is returned in the order original, relative, local. With
        ' no candidate, the result is an empty string.
        If FileCount = 1 Or DontDisplay Then
            If OrigPath <> "" Then Return OrigPath
            If RelPath <> "" Then Return RelPath
            Return LocalPath
        ElseIf FileCount > 1 Then
            Dim NewForm = New frmFindFile
            Dim OptButtons() As RadioButton = {NewForm.optOrig, NewForm.optRel, NewForm.optLocal}
            Dim TextBoxes() As TextBox = {NewForm.txtOrig, NewForm.txtRel, NewForm.txtLocal}
            For Index = 0 To 2
                If FileNames(Index) <> "" Then
                    OptButtons(Index).Enabled = True
                    TextBoxes(Index).Text = FileNames(Index)
                    NewForm.ToolTip1.SetToolTip(TextBoxes(Index), FileNames(Index))
                    ' Each found entry is checked in turn, so the last one found (local first,
                    ' then relative) is preselected.
                    OptButtons(Index).Checked = True
                Else
                    OptButtons(Index).Enabled = False
                End If
            Next
            If NewForm.ShowDialog = DialogResult.OK Then
                For Index = 0 To 2
                    If OptButtons(Index).Checked Then
                        ' The user's choice to suppress this form persists for later calls through
                        ' the Static flag.
                        DontDisplay = NewForm.chkDontDisplay.Checked
                        NewForm.Dispose()
                        Return FileNames(Index)
                    End If
                Next
            Else
                NewForm.Dispose()
                Return ""
            End If
            NewForm.Dispose()
            NewForm = Nothing
        End If
        Dim OpenFileDlg As New OpenFileDialog
        'Let the user find the file if need be
        OpenFileDlg.FileName = Path.GetFileName(FullFilePath)
        OpenFileDlg.InitialDirectory = Path.GetDirectoryName(FullFilePath)
        Dim FileExt As String = Path.GetExtension(FullFilePath)
        OpenFileDlg.DefaultExt = FileExt
        ' For ".shp" the filter becomes ".shp files|*.shp|All files|*.*".
        OpenFileDlg.Filter = String.Format("{0} files|*{0}|All files|*.*", FileExt)
        OpenFileDlg.FilterIndex = 0
        OpenFileDlg.Multiselect = False
        OpenFileDlg.Title = "File not found; please browse to select"
        If OpenFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only an existing file is returned; otherwise the result is an empty string.
            If OpenFileDlg.FileName <> "" And My.Computer.FileSystem.FileExists(OpenFileDlg.FileName) Then Return OpenFileDlg.FileName
        End If
        Return ""
    End Function

    Friend Sub ShowHelp()
        Dim HelpFile As String = My.Application.Info.DirectoryPath & "\WRDBGraph.chm"
        ' Under the debugger, the help file is read from the development help folder instead of
        ' the install folder.
        If Debugger.IsAttached = True Then HelpFile = "C:\Projects\WRDB 5.0\Help\HTMLHelp\WRDBGraph.chm"

        If My.Computer.FileSystem.FileExists(HelpFile) Then
            Help.ShowHelp(Form.ActiveForm, HelpFile)
        Else
            WarningMsg("Unable to find help file: {0}", HelpFile.Replace("\", "/"))
        End If
    End Sub
    Friend Sub ShowHelp(ByVal OwnerForm As Form, ByVal TopicID As String)
        Dim HelpFile As String = My.Application.Info.DirectoryPath & "\WRDBGraph.chm"
        If Debugger.IsAttached = True Then
            HelpFile = "C:\Projects\WRDB 5.0\HELP\HTMLHelp\WRDBGraph.chm"
        End If

        If My.Computer.FileSystem.FileExists(HelpFile) Then
            ' Opens the help file at the given topic ID.
            Help.ShowHelp(OwnerForm, HelpFile, HelpNavigator.TopicId, TopicID)
        Else
            WarningMsg(StringFormat("Unable to find help file named '{0}'; please restore this file or reinstall application.", HelpFile.Replace("\", "\\")))
        End If
    End Sub

    ''' <summary>
    ''' Standalone entry point that shows the GIS form modally and disposes it when closed.
    ''' </summary>
    Public Sub Main()
        Dim f As New frmGIS("", False)
        f.ShowDialog()
        f.Dispose()
        f = Nothing
    End Sub
End Module
