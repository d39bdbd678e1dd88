' Lets the user pick a calibration table, branch, station and parameter from cascading combo
' boxes, then shows the matching calibration report as HTML that can be copied to the clipboard.
' Choosing an item in one combo refills the next one. Loading the form therefore starts a chain
' from calibration through branch and station to parameter, and the parameter change renders the
' report. The Default properties are set before loading and choose the first selection at each
' level when the list contains them.
Imports HTMLBuilder.clsHTMLBuilder


Public Class frmCalibrationRpt

    ''' <summary>
    ''' Each default is used only if the matching list contains it exactly; otherwise the first real
    ''' item is selected.
    ''' </summary>
    Public Property DefaultCalibration As String = ""
    Public Property DefaultBranch As String = ""
    Public Property DefaultStation As String = ""
    Public Property DefaultParameter As String = ""

    ''' <summary>
    ''' Looks up the table by the combo's current text on every access, so it always follows the
    ''' latest selection.
    ''' </summary>
    Private ReadOnly Property Calibration() As clsCalibration
        Get
            Return CalibrationTable(cboCalibration.Text).Calibration
        End Get
    End Property

    Private Function ActiveBranch() As clsBranch
        If cboBranch.SelectedIndex = -1 Then Return Nothing
        Return Calibration.dictBranches(cboBranch.Text)
    End Function

    Private Function ActiveStation() As clsStation
        If ActiveBranch() Is Nothing OrElse cboStation.SelectedIndex = -1 Then Return Nothing
        Return ActiveBranch.dictStations(cboStation.Text)
    End Function

    Private Function ActiveParameter() As clsParameter
        If ActiveBranch() Is Nothing OrElse ActiveStation() Is Nothing OrElse cboParameter.SelectedIndex = -1 Then Return Nothing
        Return ActiveStation.dictParameters(cboParameter.Text)
    End Function

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmCalibrationRpt_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
    End Sub
    Private Sub frmCalibrationRpt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetWindowPos("WRDBGRAPH", Me)
        With cboCalibration
            For Each mytable As clsTable In OpenTables
                If mytable.TableType = clsTable.enumTableType.Calibration Then
                    .Items.Add(mytable.TableName)
                End If
            Next
            If .Items.Contains(_DefaultCalibration) Then
                .Text = _DefaultCalibration
            Else
                ' With no calibration tables open nothing is selected, so the chain of refills
                ' below never starts.
                .SelectedIndex = IIf(.Items.Count = 0, -1, 0)
            End If
        End With
    End Sub

    Private Sub cboCalibration_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCalibration.SelectedIndexChanged
        With cboBranch
            .Items.Clear()
            .Items.AddRange((New List(Of String)(Calibration.dictBranches.Keys)).ToArray)
            ' After Clear the selection moves from -1 to a real item, which raises this combo's
            ' change event and so refreshes the stations.
            .SelectedIndex = -1
            If .Items.Contains(_DefaultBranch) Then
                .Text = _DefaultBranch
            Else
                .SelectedIndex = IIf(.Items.Count = 0, -1, 0)
            End If
        End With
    End Sub

    Private Sub cboBranch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBranch.SelectedIndexChanged
        With cboStation
            .Items.Clear()
            .Items.Add("(All Stations--Long Report)")
            .Items.AddRange((New List(Of String)(ActiveBranch.dictStations.Keys)).ToArray)
            .SelectedIndex = -1
            If .Items.Contains(_DefaultStation) Then
                .Text = _DefaultStation
            Else
                ' Index 0 is the all-stations entry, so the default is index 1, the first real
                ' station; a branch with three stations gives four items and selects the first
                ' station.
                .SelectedIndex = IIf(.Items.Count() <= 1, -1, 1)
            End If
        End With
    End Sub

    Private Sub cboStation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStation.SelectedIndexChanged
        With cboParameter
            .Items.Clear()

            ' The all-stations entry has no key in dictStations, so the list is the sorted union
            ' of parameter names across the branch's stations, each listed once.
            If cboStation.Text.StartsWith("(All") Then
                Dim AllParams As New List(Of String)
                Dim key As String
                For Each mystation As clsStation In ActiveBranch.dictStations.Values
                    For Each key In mystation.dictParameters.Keys
                        If Not AllParams.Contains(key) Then
                            AllParams.Add(key)
                        End If
                    Next
                Next
                AllParams.Sort()
                .Items.AddRange(AllParams.ToArray)
            Else
                .Items.AddRange((New List(Of String)(ActiveStation.dictParameters.Keys)).ToArray)
            End If

            .SelectedIndex = -1
            If .Items.Contains(_DefaultParameter) Then
                .Text = _DefaultParameter
            Else
                .SelectedIndex = IIf(.Items.Count = 0, -1, 0)
            End If
        End With
    End Sub

    Private Sub cboParameter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboParameter.SelectedIndexChanged
        With rptHTML
            ' The station text may be the all-stations entry, which goes to CreateReport
            ' unchanged.
            .DocumentText = Calibration.CreateReport(cboStation.Text, cboParameter.Text, enumFontSize.Normal)
        End With
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        'copy HTML table to clipboard
        'include version number 1.0 and byte offset header information
        'so that the table may be pasted and recognized by other programs
        Dim html As String = String.Format("Version:1.0{0}StartHTML:0000000105{0}EndHTML:{1,10:0}{0}StartFragment:0000000105{0}EndFragment:{1,10:0}{0}", vbCrLf, System.Text.Encoding.UTF8.GetByteCount(rptHTML.DocumentText) + 105)
        ' The header is exactly 105 bytes (13+22+20+26+24 with CRLFs), so the HTML starts at
        ' offset 105 and ends at its UTF-8 byte count plus 105; {1,10:0} pads that offset to ten
        ' characters to keep the header length fixed.
        Clipboard.SetDataObject(New DataObject(DataFormats.Html, html & rptHTML.DocumentText))
    End Sub

End Class
