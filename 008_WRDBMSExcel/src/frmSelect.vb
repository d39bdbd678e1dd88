''' <summary>
''' Pick one (or, with MultiSelect, several) of the items put in lstItems; OK or Cancel closes it.
''' </summary>
Public Class frmSelect
  Inherits Form

  ''' <summary>
  ''' Friend so the calling code can fill Items before ShowDialog and read the selection after the
  ''' form closes.
  ''' </summary>
  Friend WithEvents lstItems As New ListBox
  Private WithEvents btnOK As New Button
  Private WithEvents btnCancel As New Button

  Public Sub New(ByVal MultiSelect As Boolean)
    Text = "Select"
    ClientSize = New Size(260, 300)
    FormBorderStyle = FormBorderStyle.FixedDialog
    StartPosition = FormStartPosition.CenterParent
    MinimizeBox = False
    MaximizeBox = False
    lstItems.SetBounds(8, 8, 244, 246)
    ' IIf returns Object, so its result is converted back to SelectionMode. MultiExtended allows
    ' Shift and Ctrl ranges.
    lstItems.SelectionMode = IIf(MultiSelect, SelectionMode.MultiExtended, SelectionMode.One)
    btnOK.SetBounds(96, 264, 75, 26)
    btnOK.Text = "OK"
    ' With DialogResult set on each button, a click closes the modal dialog with that result, and
    ' no click handler is needed.
    btnOK.DialogResult = DialogResult.OK
    btnCancel.SetBounds(177, 264, 75, 26)
    btnCancel.Text = "Cancel"
    btnCancel.DialogResult = DialogResult.Cancel
    Controls.AddRange(New Control() {lstItems, btnOK, btnCancel})
    AcceptButton = btnOK
    CancelButton = btnCancel
  End Sub

  Private Sub lstItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstItems.DoubleClick
    ' A double-click counts as OK: PerformClick goes through btnOK's DialogResult.
    btnOK.PerformClick()
  End Sub
End Class
