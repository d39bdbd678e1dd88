' Handles the graph form's File, Draw, View and Tools menu actions: exporting graphs as images to
' the clipboard or to files, packing a saved graph file and its data sources into a zip archive,
' starting shape drawing on the active graph tab, and keeping the zoom and series controls in step
' with that tab. Image export either copies each ZedGraph control as it appears on screen or
' builds a white page bitmap at the chosen inches and DPI. In the second case it fills a grid of
' cells from a layout, passing each cell to one of two RenderGraphPane overloads: one for a graph
' tab, one for an HTML calibration report. Export options and the last save directory are kept
' with SaveSetting/GetSetting under the WRDBGRAPH "SendToImage" section. Toolbar drawing buttons
' forward to the matching menu items, and opening any menu pauses the animation.
Imports Microsoft.VisualBasic.FileIO
Imports ZedGraph

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

#Region "Menu:  File"

    Private Sub mnuFileImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImage.Click

        Dim sFile As String = ""

        Try

            ' Static, so it keeps its value across clicks for the rest of the session; once set,
            ' the "sent to the graphics file" notice is not shown again.
            Static sbPrompted As Boolean = False

            Dim ImageType As String = ""

            Dim LayoutName As String = ""
            Dim Resize As Boolean
            Dim Resolution As Integer
            Dim Format As frmImage.enumFormat
            Dim sbAllTabs As Boolean

            Dim Width, Height As Double
            Dim ImageDialog As New frmImage


            ' The dialog opens with the layout last used for export selected.
            ImageDialog.cboLayout.Text = ActiveLayoutName

            If ImageDialog.ShowDialog(GraphForm) = Windows.Forms.DialogResult.OK Then
                Resize = ImageDialog.chkResize.Checked
                ' Val gives 0 for text that isn't numeric. A zero resolution makes the Bitmap
                ' built below zero pixels wide, which throws and is reported by the Catch at the
                ' end.
                Resolution = CInt(Val(ImageDialog.txtResolution.Text))
                ' The combo's item order must match frmImage.enumFormat, because the selected
                ' index is cast straight to the enum.
                Format = CType(ImageDialog.cboFormat.SelectedIndex, frmImage.enumFormat)
                ' Options are saved only when the dialog returns OK; Cancel disposes the dialog
                ' and exports nothing.
                SaveSetting("WRDBGRAPH", "SendToImage", "Resize", CStr(Resize))
                SaveSetting("WRDBGRAPH", "SendToImage", "Resolution", CStr(Resolution))
                SaveSetting("WRDBGRAPH", "SendToImage", "Format", CStr(Format))

                Width = Val(ImageDialog.txtWidth.Text)
                Height = Val(ImageDialog.txtHeight.Text)
                LayoutName = ImageDialog.cboLayout.Text
                sbAllTabs = ImageDialog.chkAllGraphs.Checked
                ImageDialog.Dispose()
            Else
                ImageDialog.Dispose()
                Exit Sub

            End If
            ImageDialog = Nothing

            'Create/get layout
            Dim NewLayout As clsLayout = Nothing

            ' A "(Single..." choice builds a temporary 1x1 auto-assign layout named Temp. It is
            ' not added to Layouts, and ActiveLayoutName is left unchanged.
            If (LayoutName.StartsWith("(Single")) Then
                NewLayout = New clsLayout("Temp")
                With NewLayout
                    .NumRows = 1
                    .NumCols = 1
                    .AutoAssign = True
                End With
            Else
                ' A layout name that isn't in Layouts ends the export silently.
                If Not (Layouts.TryGetValue(LayoutName, NewLayout)) Then Exit Sub
                ActiveLayoutName = LayoutName
            End If

            '******************************

            Dim FirstTab As Integer
            Dim LastTab As Integer

            ' Exporting all tabs with an auto-assign layout covers every tab page except the last
            ' one. For example, 5 tab pages give the range 0 to 3.
            If sbAllTabs And NewLayout.AutoAssign Then
                FirstTab = 0
                LastTab = GraphForm.TabGraph.TabPages.Count - 2
            Else
                ' A fixed layout's images are its own pages, one step per entry in PageContents;
                ' otherwise the range starts at the selected tab.
                FirstTab = IIf(Resize And Not NewLayout.AutoAssign, 0, GraphForm.TabGraph.SelectedIndex)
                ' The range runs for PageContents.Count steps from FirstTab. For a fixed layout
                ' with Resize, FirstTab is 0, so j indexes PageContents directly, one page per
                ' image.
                LastTab = FirstTab + NewLayout.PageContents.Count - 1

            End If

            Dim j As Integer
            j = FirstTab

            While j <= LastTab

                '******************************
                Dim Img As Bitmap
                ' Records whether this pass makes the first image, so that ExpertMode still shows
                ' the save dialog once before saving the remaining images without asking.
                Dim FirstImage As Boolean = (j = FirstTab)

                '******************************
                'Are we using thumbnails, or constructing a full design?

                If (Resize) Then
                    ' Width and Height are in inches, so the pixel size is inches times DPI. For
                    ' example, 6.5 x 9 inches at 300 DPI gives a 1950 x 2700 pixel page.
                    Img = New Bitmap(CInt(Width * Resolution), CInt(Height * Resolution))
                    Img.SetResolution(Resolution, Resolution)  'needed for imaging to work
                    Dim gPic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Img)
                    Using WhiteBrush As New SolidBrush(Color.White)
                        ' The page is painted white first, so margins, "None" cells and cells left
                        ' unfilled come out white instead of transparent.
                        gPic.FillRectangle(WhiteBrush, New Rectangle(0, 0, Img.Width, Img.Height))
                    End Using
                    gPic.Dispose()
                    gPic = Nothing

                    '******************************
                    '***** CONSTRUCT THE FULL SCREEN IMAGE


                    If (sbAllTabs) And (NewLayout.NumCols = 1) And (NewLayout.NumRows = 1) Then
                        ' With one graph per image over all tabs, each file is named after its tab
                        ' caption.
                        ImageType = GraphForm.TabGraph.TabPages(j).Text

                    Else
                        ' The label numbers images by how many cells each one holds. For example,
                        ' a 2x2 auto-assign layout named Four over tabs 0 to 5 gives CellsPerImage
                        ' 4; j=0 yields "Four-1 of 2", since Int(6/4 + 0.99) = Int(2.49) = 2.
                        Dim CellsPerImage As Integer = If(NewLayout.AutoAssign, NewLayout.NumRows * NewLayout.NumCols, 1)
                        ImageType = String.Format("{0}-{1} of {2}", NewLayout.Name, (j - FirstTab) \ CellsPerImage + 1, _
                                                   Int((LastTab - FirstTab + 1) / CellsPerImage + 0.99))
                    End If

                    Dim RowHeight As Double

                    For i = 0 To NewLayout.NumRows - 1
                        For k As Integer = 0 To NewLayout.NumCols - 1

                            'we will need the entire dimensions several times, so store these independently
                            Dim PageWidth As Double = Width   'Actual printable Width, inclusive of the margins
                            ' Margins sit only between columns, so the page width minus the gaps
                            ' is split evenly. For example, 6.5 inches, margin 0.25 and 2 columns
                            ' give (6.5 - 0.25) / 2 = 3.125 inches per column.
                            Dim ColWidth As Double = (Width - NewLayout.RowColMargin * (NewLayout.NumCols - 1)) / NewLayout.NumCols

                            RowHeight = (Height - NewLayout.RowColMargin * (NewLayout.NumRows - 1)) / NewLayout.NumRows

                            'Set the location in terms of pixels within the grid
                            Dim XPos As Double = k * ColWidth + NewLayout.RowColMargin * k
                            ' Offsets are in inches and are converted to pixels by the renderers.
                            ' In the example above, column k=1 starts at 3.125 + 0.25 = 3.375
                            ' inches.
                            Dim YPos As Double = i * RowHeight + NewLayout.RowColMargin * i

                            'If using autoassignment, we have the scaling specifications for each tab stored
                            'internally. Otherwise we must determine it from the grid specs
                            If NewLayout.AutoAssign Then
                                Using gCell As Graphics = Graphics.FromImage(Img)
                                    RenderGraphPane(ActiveGraphTab(j), Width, ColWidth, RowHeight, XPos, YPos, Resolution, gCell)
                                End Using
                                j += 1
                                If j > LastTab Then Exit For

                            Else

                                Dim TokenType, TokenName As String
                                TokenType = ""
                                TokenName = ""

                                Dim Token As String = ""
                                Dim TabName As String = ""

                                ' Each PageContents entry is a grid indexed column first, then
                                ' row. A cell holding "None" is left blank.
                                Select Case NewLayout.PageContents(j)(k, i)
                                    Case "None"
                                    Case Else
                                        ' A cell that parses as a calibration reference is drawn
                                        ' as an HTML report from CalibrationTable, using the
                                        ' WebBrowser-based overload.
                                        If clsCalibration.TryParseCalibrationString(NewLayout.PageContents(j)(k, i), TokenType, TokenName, Token, TabName) Then
                                            Dim Table As String = CalibrationTable(TokenType).Calibration.CreateReport(Token, TabName, HTMLBuilder.clsHTMLBuilder.enumFontSize.xTiny)
                                            Using gCell As Graphics = Graphics.FromImage(Img)
                                                RenderGraphPane(Table, PageWidth, ColWidth, RowHeight, XPos, YPos, Resolution, gCell)
                                            End Using

                                        Else
                                            ' Any other cell text is matched against the tab
                                            ' captions. Only the first matching tab is drawn, and
                                            ' with no match the cell stays blank.
                                            For l = 0 To TabGraph.TabCount - 1
                                                If TabGraph.TabPages(l).Text = NewLayout.PageContents(j)(k, i) Then
                                                    Using gCell As Graphics = Graphics.FromImage(Img)
                                                        RenderGraphPane(ActiveGraphTab(l), PageWidth, ColWidth, RowHeight, XPos, YPos, Resolution, gCell)
                                                    End Using
                                                    Exit For
                                                End If

                                            Next

                                        End If

                                End Select
                            End If

                        Next

                        ' Leaves the row loop as well once the inner loop has used up the tab
                        ' range.
                        If j > LastTab Then Exit For

                    Next
                    ' In a fixed layout, j advances only here, so each PageContents entry produces
                    ' exactly one image.
                    If Not (sbAllTabs And NewLayout.AutoAssign) Then j += 1

                    '***************************************
                    'Send image to the appropriate place
                    If Format = frmImage.enumFormat.Metafile Then
                        ' Both clipboard formats replace whatever the clipboard held before, which
                        ' is why the loop pauses after each image further down.
                        ClipboardMetafileHelper.CopyToClip(Img)
                    ElseIf Format = frmImage.enumFormat.Bitmap Then
                        Clipboard.SetImage(Img)

                    Else
                        'Select File Image Type
                        Dim FileImageType As System.Drawing.Imaging.ImageFormat = Imaging.ImageFormat.Jpeg

                        ' The default file name is the remembered directory (AppDataPath when none
                        ' is stored) plus the image label with a .jpg extension.
                        sFile = CType(GetSetting("WRDBGRAPH", "SendToImage", "Directory", AppDataPath), String) & "\" & ImageType & ".jpg"
                        ' In ExpertMode, every image after the first goes straight to
                        ' the remembered directory as JPEG with no dialog.
                        If ExpertMode And Not FirstImage Then
                            Img.Save(sFile, FileImageType)
                        Else
                            Dim SaveImageDialog As New SaveFileDialog
                            SaveImageDialog.AddExtension = True
                            SaveImageDialog.InitialDirectory = CType(GetSetting("WRDBGRAPH", "SendToImage", "Directory", AppDataPath), String)
                            SaveImageDialog.FileName = sFile
                            SaveImageDialog.Filter = "JPEG|*.jpg|BMP|*.bmp|GIF|*.gif|PNG|*.png|TIFF|*.tif"
                            SaveImageDialog.FileName = sFile

                            If SaveImageDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                                ' The chosen extension decides the encoder. Any extension not
                                ' listed here keeps the JPEG default set above.
                                Dim ext As String = (System.IO.Path.GetExtension(SaveImageDialog.FileName).ToUpper)
                                Select Case ext
                                    Case ".JPG"
                                        FileImageType = Imaging.ImageFormat.Jpeg
                                    Case ".BMP"
                                        FileImageType = Imaging.ImageFormat.Bmp
                                    Case ".GIF"
                                        FileImageType = Imaging.ImageFormat.Gif
                                    Case ".PNG"
                                        FileImageType = Imaging.ImageFormat.Png
                                    Case ".TIF"
                                        FileImageType = Imaging.ImageFormat.Tiff
                                End Select

                                sFile = SaveImageDialog.FileName
                                Img.Save(sFile, FileImageType)

                                ' The chosen folder is remembered as the default for later
                                ' exports.
                                SaveSetting("WRDBGRAPH", "SendToImage", "Directory", System.IO.Path.GetDirectoryName(sFile))

                            Else
                                ' Cancelling the save dialog ends the whole export, including any
                                ' images still to come in the range.
                                SaveImageDialog.Dispose()
                                Exit Sub

                            End If
                            SaveImageDialog.Dispose()
                            SaveImageDialog = Nothing

                        End If

                    End If

                Else
                    ' Without Resize, the control is exported at its on-screen size and look, one
                    ' tab per pass.
                    Dim Zed = (ActiveGraphTab(j).Zed)

                    If Format = frmImage.enumFormat.Metafile Then
                        ClipboardMetafileHelper.CopyToClip(Zed.GraphPane)

                    ElseIf Format = frmImage.enumFormat.Bitmap Then
                        Zed.Copy(False)

                    Else
                        ' The control is hidden while its image is saved and shown again
                        ' afterwards.
                        Zed.Visible = False
                        sFile = CType(GetSetting("WRDBGRAPH", "SendToImage", "Directory", AppDataPath), String) & "\" & GraphForm.TabGraph.TabPages(j).Text & ".jpg"

                        If ExpertMode And j <> FirstTab Then
                            Zed.MasterPane.GetImage().Save(sFile, System.Drawing.Imaging.ImageFormat.Jpeg)

                        Else
                            ' The directory is remembered only when a non-empty path comes back
                            ' from SaveAs.
                            sFile = Zed.SaveAs(sFile)

                            If sFile <> "" Then
                                SaveSetting("WRDBGRAPH", "SendToImage", "Directory", System.IO.Path.GetDirectoryName(sFile))

                            End If

                        End If
                        Zed.Visible = True

                    End If

                    Zed = Nothing

                    j += 1

                End If

                ' The file notice appears once per session, never in ExpertMode, and only when a
                ' file name was produced.
                If Format = frmImage.enumFormat.File Then
                    If sFile <> "" And Not sbPrompted And Not ExpertMode Then

                        WarningMsg("The graph image has been send to the graphics file; " & _
                                   IIf(Resize, "if used so that it prints {0} inches wide and {1} inches high, fonts " & _
                                               "and symbols will be scaled properly.", "it is an exact replica of the image " & _
                                               "that appears on your screen.") & "\n\nThis message will not reappear this session.", Width, Height)

                    End If

                Else
                    ' While more images remain (j has already moved past the one just copied),
                    ' this message box holds the loop so the user can paste before the next image
                    ' overwrites the clipboard. After the last image, no message appears.
                    If j - 1 < LastTab Then
                        WarningMsg("The graph image has been send to the clipboard; " & _
                                   IIf(Resize, "if used so that it prints {0} inches wide and {1} inches high, fonts " & _
                                               "and symbols will be scaled properly.", "it is an exact replica of the image " & _
                                               "that appears on your screen.") & _
                                   IIf((j - 1 < LastTab), "\n\nEach tab is being placed on the clipboard sequentially, " & _
                                      "replacing the prior clipboard contents. The graph has just been copied there." & _
                                      "\n\nSwitch to your other application and paste this image at the desired location " & _
                                      "(hint: use Alt-Tab to switch applications, and Cntl-V to paste). Then return here " & _
                                      "and click OK or press the Enter key to proceed to the next graph tab.", _
                                      "\n\nThe graph image has just been copied to the clipboard. Switch to your other " & _
                                      "application and paste this image at the desired location (hint: use Alt-Tab to " & _
                                      "switch applications, and Cntl-V to paste)."), Width, Height)

                    End If

                End If

                ' Set after the first pass whatever the format, so the file notice is shown at
                ' most once per session.
                sbPrompted = True
            End While

        Catch ex As Exception
            ' Any failure is reported here and ends the export; images not yet produced are
            ' skipped.
            ErrorMsg("", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Renders one graph tab into a cell of the page graphics g. It temporarily switches the
    ''' ZedGraph pane to font and pen scaling, using BaseDimension (the page width in inches) as the
    ''' reference, and undocks the control so it can be sized to the cell in pixels. It takes the
    ''' pane image at Resolution DPI and draws it at the cell offset converted to pixels. Afterwards
    ''' it restores docking, scaling, visibility, the FontScaleFactor and the border, so the
    ''' on-screen graph looks as it did before.
    ''' </summary>
    Private Sub RenderGraphPane(ByVal GraphTab As clsGraphTab, ByVal BaseDimension As Double, ByVal PrintWidth As Double, _
        ByVal PrintHeight As Double, ByVal XOffset As Double, ByVal YOffset As Double, ByVal Resolution As Integer, ByVal g As Graphics)

        With GraphTab
            Dim Pixel As Integer
            Using gZed As Graphics = .Zed.CreateGraphics()
                Pixel = CType(gZed.DpiX, Integer)
            End Using

            .Zed.Visible = False
            .Zed.GraphPane.IsFontsScaled = True
            .Zed.GraphPane.IsPenWidthScaled = True

            Dim BorderVisible As Boolean = .Zed.GraphPane.Border.IsVisible
            ' The border setting comes from the layout stored under ActiveLayoutName, which
            ' mnuFileImage_Click updates only for named layouts, not for the temporary
            ' single-graph layout.
            .Zed.GraphPane.Border.IsVisible = Layouts(ActiveLayoutName).DrawBorders

            .Zed.Dock = System.Windows.Forms.DockStyle.None
            Dim tempFSF As Double = .GraphOptions.FontScaleFactor
            ' The user's font scale factor is set to 1 while printing so that only BaseDimension
            ' governs font size; the saved value is put back after drawing.
            .GraphOptions.FontScaleFactor = 1
            .Zed.GraphPane.BaseDimension = CSng(BaseDimension)

            ' The cell size in pixels is its size in inches times DPI, for example 3.125 inches at
            ' 300 DPI gives 938 pixels.
            .Zed.Width = (CInt(PrintWidth * Resolution))
            .Zed.Height = (CInt(PrintHeight * Resolution))
            .Zed.Refresh()

            Dim bm As System.Drawing.Image = .Zed.GraphPane.GetImage(.Zed.Width, .Zed.Height, CSng(Resolution))
            g.DrawImage(bm, New Point(CInt(XOffset * Resolution), CInt(YOffset * Resolution)))
            bm.Dispose()

            .GraphOptions.FontScaleFactor = tempFSF
            .Zed.Dock = Windows.Forms.DockStyle.Fill
            .Zed.GraphPane.IsFontsScaled = False
            .Zed.GraphPane.IsPenWidthScaled = False

            .Zed.Visible = True

            .Zed.GraphPane.Border.IsVisible = BorderVisible
        End With

    End Sub

    ''' <summary>
    ''' Renders HTML (a calibration report) into a cell by loading it into an offscreen WebBrowser
    ''' and drawing the control to a bitmap. The bitmap is placed on g at the cell offset converted
    ''' to pixels.
    ''' </summary>
    Private Sub RenderGraphPane(ByVal Html As String, ByVal BaseDimension As Double, ByVal PrintWidth As Double, _
        ByVal PrintHeight As Double, ByVal XOffset As Double, ByVal YOffset As Double, ByVal Resolution As Integer, ByVal g As Graphics)

        Dim Pixel As Integer
        Using gMe As Graphics = Me.CreateGraphics()
            Pixel = CType(gMe.DpiX, Integer)
        End Using
        Dim WB As New WebBrowser


        With WB
            ' The browser is sized in screen pixels scaled by 1800/Resolution. For example, at 300
            ' DPI the scale is 6, so a 3-inch cell on a 96 DPI screen becomes 3 x 96 x 6 = 1728
            ' pixels wide, and the report is laid out on a large surface before being scaled down.
            Dim ScaleFac As Double = 1800 / Resolution
            .ClientSize = New Size(CInt(PrintWidth * Pixel * ScaleFac), CInt(PrintHeight * Pixel * ScaleFac))
            .ScrollBarsEnabled = False
            .DocumentText = Html

            ' Pumps window messages until the document has loaded; DrawToBitmap before that point
            ' would capture an empty page.
            Do Until .ReadyState = WebBrowserReadyState.Complete
                Application.DoEvents()

            Loop

            Dim bmp As New Bitmap(.ClientSize.Width, .ClientSize.Height)
            ' Giving the bitmap a DPI of screen DPI times ScaleFac (576 in the example) makes
            ' DrawImage at a point draw it at its physical size: 1728 / 576 = 3 inches, which
            ' fills the 3-inch cell on the Resolution-DPI page.
            bmp.SetResolution(CSng(Pixel * ScaleFac), CSng(Pixel * ScaleFac))
            .DrawToBitmap(bmp, New Rectangle(0, 0, .ClientSize.Width, .ClientSize.Height))

            g.DrawImage(bmp, New Point(CInt(XOffset * Resolution), CInt(YOffset * Resolution)))

            .Dispose()
            bmp.Dispose()

        End With

    End Sub

#End Region

#Region "Menu:  Draw"

    ''' <summary>
    ''' Arms the active tab for shape drawing. The tab waits for its first point, shows a move
    ''' cursor and has zoom turned off so mouse drags go to the drawing instead of zooming. The
    ''' shape is chosen by which menu item raised the event.
    ''' </summary>
    Private Sub mnuDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawArrow.Click, _
        mnuDrawLine.Click, mnuDrawBox.Click, mnuDrawEllipse.Click, mnuDrawTextbox.Click

        With ActiveGraphTab()
            .DrawMode = clsGraphTab.enumDrawMode.FirstPoint
            .Zed.Cursor = Cursors.SizeAll
            .Zed.IsEnableZoom = False
            If sender Is mnuDrawArrow Then
                .DrawType = clsGraphTab.enumDrawType.Arrow
            ElseIf sender Is mnuDrawLine Then
                .DrawType = clsGraphTab.enumDrawType.Line
            ElseIf sender Is mnuDrawBox Then
                .DrawType = clsGraphTab.enumDrawType.Box
            ElseIf sender Is mnuDrawEllipse Then
                .DrawType = clsGraphTab.enumDrawType.Ellipse
            ElseIf sender Is mnuDrawTextbox Then
                .DrawType = clsGraphTab.enumDrawType.Textbox
            End If

        End With

    End Sub

    Private Sub mnuDrawColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawColor.Click

        ' The dialog opens with the tab's current drawing color, and the new color is applied only
        ' on OK.
        Dim ColorDlg As New ColorDialog
        ColorDlg.Color = CType(ActiveGraphTab().DrawColor, System.Drawing.Color)

        If ColorDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ActiveGraphTab().DrawColor = CType(ColorDlg.Color, System.Drawing.Color)
        End If
        ColorDlg.Dispose()
        ColorDlg = Nothing

    End Sub

    Private Sub mnuDraw2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrawDeleteAll.Click, _
        mnuDrawHideAll.Click, mnuDrawShowAll.Click

        Dim Pane As GraphPane = ActiveGraphTab().Zed.GraphPane
        ' Delete All removes only objects whose Tag is Nothing, so tagged objects survive. It
        ' walks backwards so that RemoveAt doesn't shift items not yet visited.
        If sender Is mnuDrawDeleteAll Then
            For i = Pane.GraphObjList.Count - 1 To 0 Step -1
                If Pane.GraphObjList(i).Tag Is Nothing Then Pane.GraphObjList.RemoveAt(i)

            Next
        Else
            ' Show All and Hide All apply to every object in the list, tagged ones included.
            For Each obj In Pane.GraphObjList
                obj.IsVisible = (sender Is mnuDrawShowAll)

            Next

        End If
        Pane = Nothing

        ActiveGraphTab().Zed.Refresh()

    End Sub

    ''' <summary>
    ''' Toolbar buttons forward to the matching menu items with PerformClick, so each action is
    ''' carried out only by the menu handlers.
    ''' </summary>
    Private Sub tbDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDrawArrow.Click, _
        tbDrawBox.Click, tbDrawEllipse.Click, tbDrawLine.Click, tbDrawTextbox.Click, tbDrawDeleteAll.Click, _
        tbDrawShowAll.Click, tbDrawHideAll.Click

        If sender Is tbDrawArrow Then
            mnuDrawArrow.PerformClick()
        ElseIf sender Is tbDrawLine Then
            mnuDrawLine.PerformClick()
        ElseIf sender Is tbDrawBox Then
            mnuDrawBox.PerformClick()
        ElseIf sender Is tbDrawEllipse Then
            mnuDrawEllipse.PerformClick()
        ElseIf sender Is tbDrawTextbox Then
            mnuDrawTextbox.PerformClick()

        ElseIf sender Is tbDrawDeleteAll Then
            mnuDrawDeleteAll.PerformClick()
        ElseIf sender Is tbDrawShowAll Then
            mnuDrawShowAll.PerformClick()
        ElseIf sender Is tbDrawHideAll Then
            mnuDrawHideAll.PerformClick()
        End If

    End Sub

#End Region

#Region "Menu:  View"

    Private Sub trkAnim_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkAnim.VisibleChanged
        ' The animation limits are recalculated each time the trackbar becomes visible.
        If trkAnim.Visible Then ResetAnimationLimits()
    End Sub

    Private Sub mnuFileArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileArchive.Click
        Try
            ' The archive is named after the saved graph file and includes it, so an unsaved graph
            ' cannot be archived.
            If GroupFileName = "" Then
                WarningMsg("You cannot archive a graph until you have saved the graph file.")
                Exit Sub

            End If

            Dim bReportArchiveErrorData As Boolean
            Dim SaveFileDialog As New SaveFileDialog

            SaveFileDialog.AddExtension = True
            SaveFileDialog.CreatePrompt = False
            SaveFileDialog.DefaultExt = ".zip"
            SaveFileDialog.InitialDirectory = AppDataPath
            SaveFileDialog.FileName = IO.Path.ChangeExtension(GroupFileName, ".zip")
            SaveFileDialog.Filter = "Archive Files (*.zip)|*.zip"
            SaveFileDialog.OverwritePrompt = True
            SaveFileDialog.Title = "Select Archive"

            If SaveFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                SaveFileDialog.Dispose()
                Exit Sub

            End If
            Dim sFile As String = SaveFileDialog.FileName
            SaveFileDialog.Dispose()
            SaveFileDialog = Nothing

            ' Any existing file at the chosen path is deleted before a new archive is created
            ' there; the dialog has already asked the user to confirm overwriting.
            If My.Computer.FileSystem.FileExists(sFile) Then My.Computer.FileSystem.DeleteFile(sFile)
            Dim Zip As ICSharpCode.SharpZipLib.Zip.ZipFile = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(sFile)
            Try

            bReportArchiveErrorData = False
            ' The form is disabled while the archive is built. The outer Finally turns it back on
            ' and clears the progress text, even after an error.
            Enabled = False
            For Each Table In OpenTables
                Dim sDataSource As String = ""
                ' Each table type maps to the path that goes into the archive. ODBC and Imported
                ' tables have no local file, so they only set the flag that adds a note to the
                ' final message.
                Select Case Table.TableType
                    Case clsTable.enumTableType.DBF
                        sDataSource = Table.DataSource & Table.TableFile 'a folder table's file (DBF, CSV and TXT are one kind)
                    Case clsTable.enumTableType.CSV
                        ' For CSV tables, the path added is the folder that holds DataSource, not
                        ' a single file.
                        sDataSource = IO.Path.GetDirectoryName(Table.DataSource)
                    Case clsTable.enumTableType.WRDBData
                        sDataSource = Table.DataSource & Table.TableFile
                    Case clsTable.enumTableType.WRDB
                        sDataSource = Table.DataSource
                    Case clsTable.enumTableType.ODBC, clsTable.enumTableType.Imported
                        bReportArchiveErrorData = True
                    Case Else

                End Select
                If sDataSource <> "" Then
                    If Table.TableType = clsTable.enumTableType.WRDBData Then
                        Dim FileName As String

                        ' For WRDBData tables, DataSource & TableFile is searched as a folder, and
                        ' every top-level file with the same extension as DataSource is added,
                        ' each in its own update batch.
                        For Each FileName In My.Computer.FileSystem.GetFiles(sDataSource, FileIO.SearchOption.SearchTopLevelOnly, "*" & System.IO.Path.GetExtension(Table.DataSource))
                            WriteProgress(Me, "Updating archive file with {0}...", FileName)
                            Zip.BeginUpdate()
                            Zip.Add(FileName)
                            Zip.CommitUpdate()
                        Next
                    Else
                        WriteProgress(Me, "Updating archive file with {0}...", Table.ToString)
                        ' The project's database connection is closed before its file is added, so
                        ' the database is not held open by the program while it is copied into the
                        ' zip.
                        If Not Table.WRDBProject Is Nothing Then Table.WRDBProject.DB.Connection.Close()
                        Zip.BeginUpdate()
                        Zip.Add(sDataSource)
                        Zip.CommitUpdate()
                    End If
                End If
            Next

            Zip.BeginUpdate()
            ' The graph file itself is added last. The inner Finally closes the zip even when
            ' adding a file fails.
            Zip.Add(GroupFileName)
            Zip.CommitUpdate()
            Finally
                Zip.Close()
            End Try

            frmInfoMsg.ShowInfoMsg("Send to Archive", "Archive file {0} has been created containing the .Graph " & _
                "file and all the data files referenced by it." & _
                IIf(bReportArchiveErrorData, " Note that one or more referenced tables were contained in " & _
                "client/server databases for which the data could not be archived.", ""), sFile)

        Catch ex As Exception
            ErrorMsg("Unable to create archive file.", ex)

        Finally
            WriteProgress(Me)
            Me.Enabled = True

        End Try

    End Sub

    Private Sub mnuViewZoomMode_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuViewZoomMode.DropDownItemClicked
        ' The enum value is the item's menu position plus one, so the menu order must match
        ' enumZoomOptions. For example, the second item gives the value 2.
        ActiveGraphTab().GraphOptions.ZoomOption = CType(mnuViewZoomMode.DropDownItems.IndexOf(e.ClickedItem) + 1, enumZoomOptions)

    End Sub

    Private Sub mnuViewZoomMode_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewZoomMode.DropDownOpening
        ' All checks are cleared first, then the item for the tab's current zoom option is
        ' checked; any other value leaves none checked.
        For Each i As System.Windows.Forms.ToolStripMenuItem In mnuViewZoomMode.DropDownItems
            i.Checked = False

        Next

        With ActiveGraphTab().GraphOptions
            Select Case .ZoomOption
                Case enumZoomOptions.Horizontal
                    mnuZoomH.Checked = True

                Case enumZoomOptions.Vertical
                    mnuZoomV.Checked = True

                Case enumZoomOptions.Both
                    mnuZoomB.Checked = True

                Case enumZoomOptions.Auto
                    mnuZoomA.Checked = True
            End Select
        End With

    End Sub

    Private Sub mnu_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening, mnuView.DropDownOpening, mnuGraph.DropDownOpening _
        , mnuDraw.DropDownOpening, mnuHelp.DropDownOpening, mnuTools.DropDownOpening

        ' Opening any top-level menu refreshes which items are enabled and pauses the animation.
        EnableMenus()
        tbAnimPause.PerformClick()

    End Sub

    Private Sub mnuTabGraph_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuTabGraph.Opening
        ' Opening the tab context menu also pauses the animation.
        tbAnimPause.PerformClick()

    End Sub

#End Region

#Region "Menu:  Tools"

    Private Sub lstSeries_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstSeries.ItemCheck
        Try
            ' The new check state is applied to the series at the list's SelectedIndex; nothing
            ' changes when no item is selected.
            If lstSeries.SelectedIndex <> -1 Then
                With ActiveGraphTab().Series(lstSeries.SelectedIndex)
                    ' Only Unchecked (0) hides the series; both Checked and Indeterminate show it.
                    .Visible = (e.NewValue <> 0)
                End With

                With ActiveGraphTab.Zed
                    ' AxisChange recomputes the axis ranges so the scales fit the series still
                    ' visible, and Refresh then redraws the graph.
                    .AxisChange()
                    .Refresh()
                End With

            End If

        Catch ex As Exception
            ErrorMsg("", ex)

        End Try


    End Sub

    Private Sub lstSeries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSeries.SelectedIndexChanged
        ' The two property grids are bound to the selected series and to the active tab's graph
        ' options, so edits in them act on those objects directly.
        pgSeries.SelectedObject = ActiveGraphTab().Series(lstSeries.SelectedIndex)
        pgGraphOptions.SelectedObject = ActiveGraphTab().GraphOptions

    End Sub


#End Region

End Class
