''' <summary>
''' Dialog for choosing the date and time window that the active graph tab animates. On load it
''' restores the window position and the hide-times option. It then fills the date list with the
''' distinct Date_Time values of each series' station and PCode, and the window list with the
''' enumTimeWindow names. Picking an item in either list writes the choice to the tab's
''' AnimationInfo and applies it to every series. Closing the form saves the position and the
''' checkbox.
''' </summary>
Public Class frmSelectDate

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnApply.Click

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub lstDate_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lstDate.MouseDoubleClick, lstWindow.MouseDoubleClick
        ' A double-click on either list acts like pressing Apply.
        btnApply.PerformClick()
    End Sub

    Private Sub frmSelectDate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
        ' Saved under the form's name so that Load can restore the option before the lists are
        ' built.
        SaveSetting("WRDBGRAPH", Me.Name, "chkHideTimes", chkHideTimes.Checked)
    End Sub

    Private Sub frmSelectDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetWindowPos("WRDBGRAPH", Me)
        ' This must come before FillLists because the checkbox sets the date format. If the stored
        ' value changes the box, CheckedChanged also refills the lists.
        chkHideTimes.Checked = GetSetting("WRDBGRAPH", Me.Name, "chkHideTimes", False)
        FillLists()
    End Sub

    Private Sub FillLists()
        Dim List As New List(Of Date)
        ''Get list of dates
        For Each s As clsSeries In ActiveGraphTab.Series
            Dim sid As String = ""
            Dim Pcode As String = ""
            ' The graph type decides which series class to cast to, and each of those classes
            ' supplies StationID and PCode.
            Select Case ActiveGraphTab.GraphType
                Case enumGraphType.DepthProfile
                    With (CType(s, clsSeriesDepthProfile))
                        sid = .StationID
                        Pcode = .PCode
                    End With
                Case enumGraphType.WidthProfile
                    With (CType(s, clsSeriesWidthProfile))
                        sid = .StationID
                        Pcode = .PCode
                    End With
                Case enumGraphType.LongProfile
                    With (CType(s, clsSeriesLongProfile))
                        sid = .StationID
                        Pcode = .PCode
                    End With
                Case enumGraphType.Scatter
                    With (CType(s, clsSeriesScatter))
                        sid = .StationID
                        Pcode = .PCode
                    End With
                Case Else
                    Debug.Assert(False, "Invalid graph type")
            End Select
            ' Single quotes are doubled so that IDs containing quotes stay valid SQL literals.
            ' Only rows with a non-null Depth_M supply dates.
            Dim cmd As System.Data.Common.DbDataReader = s.Table.WRDBProject.DB.ExecuteReader( _
                "SELECT DISTINCT Date_Time from {0} WHERE Station_ID='{1}' AND PCode='{2}' AND Depth_M IS NOT NULL", s.Table.TableName, Replace(sid, "'", "''"), Replace(Pcode, "'", "''"))
            While Not cmd Is Nothing AndAlso cmd.Read
                Dim d As Date = cmd.GetDateTime(0)
                ' Several series can share dates, so Contains keeps each Date once across all of
                ' them.
                If Not List.Contains(d) Then List.Add(d)
            End While
            If Not cmd Is Nothing Then cmd.Close()
        Next
        List.Sort()
        lstDate.Items.Clear()
        For Each d As Date In List
            ''Add dates to date list if not already added.
            Dim f As String = d.ToString(IIf(chkHideTimes.Checked, MyDateFormat, MyDateTimeFormat))
            ' With times hidden, dates on the same day format alike, for example 08:00 and 14:00
            ' on one day, so only one entry is added.
            If Not lstDate.Items.Contains(f) Then lstDate.Items.Add(f)
        Next
        ''Fill time window list
        lstWindow.Items.Clear()
        For Each EnumItem As String In [Enum].GetNames(GetType(enumTimeWindow))
            ' Underscores become spaces and Trim drops any space at the ends, so the item text
            ' matches the names this form sets.
            lstWindow.Items.Add(EnumItem.Replace("_", " ").Trim())
        Next
        Dim Anim As clsAnimationInfo = ActiveGraphTab.AnimationInfo
        ' Setting Text selects the matching item, which restores the current animation choice.
        lstDate.Text = Anim.DateTime.ToString(IIf(chkHideTimes.Checked, MyDateFormat, MyDateTimeFormat))
        lstWindow.Text = [Enum].GetName(GetType(enumTimeWindow), Anim.TimeWindow).Replace("_", " ").Trim
        Anim = Nothing
    End Sub

    Private Sub chkHideTimes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHideTimes.CheckedChanged
        FillLists()
        If chkHideTimes.Checked Then
            ' Hidden times pair with a 12-hour window, to match the noon time added when the date
            ' is applied.
            lstWindow.Text = "12 Hours"
        End If
    End Sub

    Private Sub lst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles lstDate.SelectedIndexChanged, lstWindow.SelectedIndexChanged
        ' This exits while the date text cannot be parsed or no window is picked, for example
        ' while the lists are refilling.
        If Not IsDate(lstDate.Text) Or lstWindow.SelectedIndex = -1 Then Exit Sub

        ' The form is disabled while the series update, which blocks further clicks.
        Enabled = False
        With ActiveGraphTab.AnimationInfo
            'Set animation info
            .DateTime = lstDate.Text & IIf(chkHideTimes.Checked, " 12:00", "")
            .TimeWindow = CType(lstWindow.SelectedIndex, enumTimeWindow)
            ''Fill profile date & time window settings
            ActiveGraphTab.SetSeriesDateTime(.DateTime, enumTimeWindow.None)
            ActiveGraphTab.SetSeriesTimeWindow(.TimeWindow)
        End With
        Enabled = True
    End Sub

End Class
