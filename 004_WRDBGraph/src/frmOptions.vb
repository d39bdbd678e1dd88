' An options dialog edits the active graph tab's ZedGraph chart through two property grids: one is
' bound to an axis wrapper picked with two combo boxes, and the other is bound to the tab's graph
' options. The chart is redrawn after every edit. On Load, general preferences are read from the
' registry under WRDBGRAPH; the Close button writes them back, and closing the form saves its
' window position. Edits raise a change flag, which ApplyToAll checks before copying format
' properties from the current tab to the other tabs.
Imports ZedGraph
Imports System.Globalization
Friend Class frmOptions
    Private _Zed As ZedGraph.ZedGraphControl
    Private _Axis As clsAxis
    ''' <summary>
    ''' The default of 1 makes Load select the second cboAxis entry, which the combo handlers map to
    ''' the Y axis.
    ''' </summary>
    Private _DefaultAxis As Integer = 1
    Private _DefaultIndex As Integer = 0

    'Use this to track if user makes changes to graph options - used with the 'apply to all tabs' option'
    Private GraphOptionsChanged As Boolean = False

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Get a reference to the ZEDGraphControl 
        _Zed = ActiveGraphTab.Zed
        ' The control and graph type are captured once, so the form stays bound to whichever tab
        ' was active when it was created, even if another tab is activated later.
        _GraphType = ActiveGraphTab.GraphType
    End Sub

    ''' <summary>
    ''' Load the program defaults
    ''' </summary>
    ''' <param name="UserDefaults"></param>
    ''' <remarks></remarks>
    Private Sub Reset(ByVal UserDefaults As Boolean)

        Dim defgraph As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Default.graph"

        ' Both branches call LoadSettings. The program-defaults branch first deletes Default.graph
        ' from the user's application data folder, so the saved defaults file is gone before
        ' settings are reloaded.
        If UserDefaults Then
            'Load the user defaults
            GraphForm.LoadSettings()
        Else
            'Just reset to original program defaults
            If My.Computer.FileSystem.FileExists(defgraph) Then My.Computer.FileSystem.DeleteFile(defgraph)
            GraphForm.LoadSettings()
        End If

        ' Both grids are refreshed so they show the values just reloaded into their bound objects.
        pgAxes.Refresh()
        pgGraph.Refresh()

    End Sub

    Private Sub cboAxis_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAxis.SelectedIndexChanged

        'Clear the index list
        With Me.cboAxisIndex
            .Items.Clear()
            ' Entry 0 offers a single X axis. Entries 1 and 2 both offer axis numbers 1 to 5 and
            ' both set the Y axis type; cboAxisIndex_SelectedIndexChanged is what tells Y and Y2
            ' apart.
            Select Case cboAxis.SelectedIndex
                Case 0
                    .Items.Add("1")
                    clsGraphTab.CurrentAxisType = enumAxisType.XAxis
                Case 1, 2
                    .Items.AddRange(New String() {"1", "2", "3", "4", "5"})
                    clsGraphTab.CurrentAxisType = enumAxisType.YAxis
            End Select
            ' Clear leaves no selection, so setting index 0 is a real change and raises
            ' cboAxisIndex_SelectedIndexChanged, which rebuilds the edited axis.
            .SelectedIndex = 0
        End With

    End Sub

    Private Sub cboAxisIndex_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAxisIndex.SelectedIndexChanged

        'Get the new axis
        Dim AxisType As clsAxis.enumAxis
        Select Case cboAxis.SelectedIndex
            Case 0
                AxisType = clsAxis.enumAxis.XAxis
            Case 1
                AxisType = clsAxis.enumAxis.YAxis
            Case 2
                AxisType = clsAxis.enumAxis.Y2Axis
        End Select

        'Set the new axis up for editing
        _Axis = New clsAxis(_Zed, AxisType, cboAxisIndex.SelectedIndex, ActiveGraphTab.GraphOptions.FontScaleFactor)
        ' A fresh wrapper is built on every selection change, and grid edits go straight to the
        ' chosen axis through it.
        pgAxes.SelectedObject = _Axis
        _Zed.AxisChange()

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click

        'Save the ini settings
        SaveSetting("WRDBGRAPH", "General", "AutoLoad", chkAutoLoad.Checked)
        SaveSetting("WRDBGRAPH", "General", "BMDMemory", chkBMDMemory.Checked)
        SaveSetting("WRDBGRAPH", "General", "ConfirmTables", chkConfirmTables.Checked)
        ' ExpertMode is also updated in memory because ApplyToAll reads it, just below, to decide
        ' whether to ask for confirmation.
        ExpertMode = chkExpertMode.Checked
        SaveSetting("WRDBGRAPH", "General", "ExpertMode", ExpertMode)

        ' The date is written with the invariant culture so Load can parse it back the same way on
        ' any locale.
        SaveSetting("WRDBGRAPH", "General", "BaseDate", dtBaseDate.Value.ToString(CultureInfo.InvariantCulture))
        ' Val reads the leading number and CInt rounds it: "12.7 h" gives 12.7 and then 13, while
        ' empty or non-numeric text gives 0.
        SaveSetting("WRDBGRAPH", "General", "TimeOffset", CInt(Val(txtTimeOffset.Text)))

        'Optionally apply format to all tabs
        If ApplyToAllTabs AndAlso GraphForm.TabGraph.TabCount > 2 Then
            ' ApplyToAll runs only when ApplyToAllTabs is on and there are more than two tabs.
            Call ApplyToAll()
        End If
        Me.Close()

    End Sub

    Private Sub ApplyToAll()

        ' OrElse short-circuits, so in expert mode no message box is shown and the copy goes ahead
        ' whenever something has changed.
        If GraphOptionsChanged AndAlso (ExpertMode OrElse WarningMsg("Are you sure you want to copy these graph format settings to all graph tabs?") = DialogResult.OK) Then

            ' CurrentOptions is the active tab's object, and the loop below also assigns it back
            ' to itself.
            Dim CurrentOptions As clsGraphOptions = ActiveGraphTab.GraphOptions
            Dim i As Integer
            ' The loop stops at TabCount - 2, so the last tab is skipped; with 4 tabs, tabs 0, 1
            ' and 2 are updated.
            For i = 0 To GraphForm.TabGraph.TabCount - 2
                With ActiveGraphTab(i).GraphOptions

                    .FillColor = CurrentOptions.FillColor
                    .LegendBorder = CurrentOptions.LegendBorder
                    .LegendFont = CurrentOptions.LegendFont
                    .LegendPos = CurrentOptions.LegendPos
                    .LegendVisible = CurrentOptions.LegendVisible
                    .NotePosition = CurrentOptions.NotePosition
                    .NoteText = CurrentOptions.NoteText
                    .ScrollBars = CurrentOptions.ScrollBars
                    .ShowPoints = CurrentOptions.ShowPoints
                    ' With an automatic title, each tab builds its own title through SetGraphTitle
                    ' instead of taking the current tab's text.
                    If CurrentOptions.AutoGraphTitle Then
                        .AutoGraphTitle = True
                        ActiveGraphTab(i).SetGraphTitle()
                    Else
                        .GraphTitle = CurrentOptions.GraphTitle
                    End If
                    .TitleFont = CurrentOptions.TitleFont
                End With
            Next
        End If
    End Sub

    Private Sub frmOptions_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
    End Sub

    ''' <summary>
    ''' Write-only; it must be set before the form loads, because Load is where it is applied to
    ''' cboAxis.
    ''' </summary>
    Friend WriteOnly Property DefaultAxis() As Integer
        Set(ByVal value As Integer)
            _DefaultAxis = value
        End Set
    End Property

    Friend WriteOnly Property DefaultIndex() As Integer
        Set(ByVal value As Integer)
            _DefaultIndex = value
        End Set
    End Property

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Set the window position
        GetWindowPos("WRDBGRAPH", Me)

        'reset the graph
        cboAxis.SelectedIndex = _DefaultAxis
        ' This must be valid for the list the axis choice just built: index 0 only for the X axis,
        ' and 0 to 4 for the Y axes.
        cboAxisIndex.SelectedIndex = _DefaultIndex
        pgGraph.SelectedObject = ActiveGraphTab.GraphOptions
        ' The pane's axis scales are recomputed and the control is repainted so the chart matches
        ' the options now shown in the grids.
        _Zed.GraphPane.AxisChange()
        _Zed.Refresh()

        'Set the preferences
        chkAutoLoad.Checked = CBool(GetSetting("WRDBGRAPH", "General", "AutoLoad", "False"))
        chkExpertMode.Checked = CBool(GetSetting("WRDBGRAPH", "General", "ExpertMode", "False"))
        chkConfirmTables.Checked = CBool(GetSetting("WRDBGRAPH", "General", "ConfirmTables", "False"))
        chkBMDMemory.Checked = CBool(GetSetting("WRDBGRAPH", "General", "BMDMemory", "False"))

        ' The fallback is 1901-01-01 whether it is read as month/day or day/month.
        dtBaseDate.Value = Date.Parse(GetSetting("WRDBGRAPH", "General", "BaseDate", "1/1/1901"), CultureInfo.InvariantCulture)
        txtTimeOffset.Text = GetSetting("WRDBGRAPH", "General", "TimeOffset", "0")

        lblApply.Text = "Note: These settings will be applied to " & IIf(ApplyToAllTabs, "all graph tabs", "current tab only")
        ' With three or more tabs, exactly one of lblApply and lnkAllTabs is shown; with fewer,
        ' neither is.
        lblApply.Visible = ApplyToAllTabs And GraphForm.TabGraph.TabCount > 2
        lnkAllTabs.Visible = Not ApplyToAllTabs And GraphForm.TabGraph.TabCount > 2

    End Sub

    ''' <summary>
    ''' Both grids share this handler, and both are refreshed whichever one raised the event.
    ''' </summary>
    Private Sub pg_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgAxes.PropertyValueChanged, pgGraph.PropertyValueChanged

        'Indicate this graph option has changed
        GraphOptionsChanged = True
        pgAxes.Refresh()
        pgGraph.Refresh()

        _Zed.GraphPane.AxisChange()
        _Zed.Refresh()

        ' The main form is flagged as modified so it knows there are unsaved graph changes.
        GraphForm._IsModified = True
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        ' This reloads user defaults and then clears the preference controls, leaving
        ' chkConfirmTables as it is. None of this reaches the registry until Close is clicked.
        Reset(True)

        'Reset user preferences to nothing
        chkAutoLoad.Checked = False
        chkExpertMode.Checked = False
        chkBMDMemory.Checked = False
        dtBaseDate.Value = New Date(1901, 1, 1)
        ' The integer is converted to the text "0".
        txtTimeOffset.Text = 0
    End Sub

    Private Sub mnuReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuResetProgram.Click, mnuResetUser.Click

        ' mnuResetUser passes True and reloads user defaults; mnuResetProgram passes False, which
        ' deletes Default.graph first.
        Reset(sender Is Me.mnuResetUser)

        'Reset user preferences to nothing
        chkAutoLoad.Checked = False
        chkExpertMode.Checked = False
        chkBMDMemory.Checked = False
        dtBaseDate.Value = New Date(1901, 1, 1)
        txtTimeOffset.Text = 0

    End Sub

    ''' <summary>
    ''' Axis values go under a section that includes the graph type number, for example "X Axis Type
    ''' 2". Fonts go to sections without that suffix, such as "X Axis ScaleFont".
    ''' </summary>
    Private Overloads Sub SaveAxis(ByVal Section As String,
                                   ByVal Axis As ZedGraph.Axis)

        With Axis
            SaveSetting("WRDBGRAPH", Section & " Type " & CInt(_GraphType), "Title", .Title.Text)
            SaveSetting("WRDBGRAPH", Section & " Type " & CInt(_GraphType), "Type", CInt(.Type))
            SaveSetting("WRDBGRAPH", Section & " Type " & CInt(_GraphType), "ScaleReverse", .Scale.IsReverse)
            ' Line breaks in the format string become a literal \n so the value fits in a single
            ' registry string.
            SaveSetting("WRDBGRAPH", Section & " Type " & CInt(_GraphType), "ScaleFormat", .Scale.Format.Replace(vbCrLf, "\n"))
            Call SaveFont(Section & " ScaleFont", .Scale.FontSpec)
            Call SaveFont(Section & " TitleFont", .Title.FontSpec)
        End With

    End Sub

    ''' <summary>
    ''' Each font property is written as its own value under the given section. The color is stored
    ''' as its ToString text, and the alignment as its integer value.
    ''' </summary>
    Private Sub SaveFont(ByVal Section As String, ByVal FontSpec As ZedGraph.FontSpec)

        With FontSpec
            SaveSetting("WRDBGRAPH", Section, "Family", .Family)
            SaveSetting("WRDBGRAPH", Section, "Size", .Size)
            SaveSetting("WRDBGRAPH", Section, "Color", .FontColor.ToString)
            SaveSetting("WRDBGRAPH", Section, "IsBold", .IsBold)
            SaveSetting("WRDBGRAPH", Section, "IsItalic", .IsItalic)
            SaveSetting("WRDBGRAPH", Section, "IsUnderline", .IsUnderline)
            SaveSetting("WRDBGRAPH", Section, "Alignment", CInt(.StringAlignment))
        End With

    End Sub

    Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click
        Dim defgraph As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Default.graph"

        'Decide on type of default saving
        Dim Tablesonly As Boolean = False
        ' Only time series graphs get the question. Other graph types always pass False as the
        ' third argument to SaveSettings.
        If ActiveGraphTab.GraphType = enumGraphType.TimeSeries Then
            Select Case MessageBox.Show(StringFormat("Do you want to save both the overall graph formatting and series formats as defaults for new graphs?\n\n" &
                                         "\b Click 'Yes' to save all graph options as well as the following series formats to be applied to new time series graphs:\n\n" &
                                         "\t- Line type, color, width, and smoothing\n" &
                                         "\t- Symbol type, size and fill\n\n" &
                                         "\b Click 'No' to only save graph options to be applied to all new graphs:\n\n" &
                                         "\t- Graph title text and font\n" &
                                         "\t- Legend position, border, font, and visibility\n" &
                                         "\t- Notes position, border, font, alignment, and visibility\n" &
                                         "\t- Graph background color, zoom option, scroll bar visibility, and animation settings\n\n" &
                                         "\b Click 'Cancel' to leave the settings as they currently are"),
                                         "Set as Default", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                ' Yes passes True and No passes False; Cancel leaves without saving anything.
                Case DialogResult.Yes
                    Tablesonly = True
                Case DialogResult.No
                    Tablesonly = False
                Case DialogResult.Cancel
                    Exit Sub
            End Select
        End If

        GraphForm.SaveSettings(defgraph, True, Tablesonly)

        'Save preferred options
        Dim graphoptions As clsGraphOptions = ActiveGraphTab.GraphOptions
        With graphoptions
            ' These three options are kept in the registry, separately from Default.graph.
            SaveSetting("WRDBGRAPH", "GraphOptions", "ZoomOption", CInt(.ZoomOption))
            SaveSetting("WRDBGRAPH", "GraphOptions", "ShowPoints", .ShowPoints)
            SaveSetting("WRDBGRAPH", "GraphOptions", "Scrollbars", .ScrollBars)
        End With

    End Sub

    Private Sub lnkAllTabs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAllTabs.Click
        ' Unlike btnClose_Click, this does not check ApplyToAllTabs, but ApplyToAll still requires
        ' an edit and, outside expert mode, a confirmation.
        ApplyToAll()
    End Sub

    Private Sub lnkClearRecent_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClearRecent.LinkClicked

        With GraphForm
            With .mru
                ' The recent-files list is emptied both in memory and in its stored copy in the
                ' registry, and then all info messages are reset.
                .RemoveAll()
                .ClearRegistry()
            End With
        End With

        Call frmInfoMsg.ResetAllInfoMsgs()

    End Sub
End Class
