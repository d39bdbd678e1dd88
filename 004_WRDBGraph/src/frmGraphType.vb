''' <summary>
''' Dialog for choosing a graph type; on OK the combo's selected index is cast straight to
''' enumGraphType, so the list order must match the enum order. The selection is restored on load
''' and saved on close.
''' </summary>
Public Class frmGraphType

    Friend GraphType As enumGraphType

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        GraphType = CType(cboGraphType.SelectedIndex, enumGraphType)
    End Sub

    Private Sub frmGraphType_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveControlValue("WRDBGRAPH", cboGraphType)
    End Sub

    Private Sub frmGraphType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        GetControlValue("WRDBGRAPH", cboGraphType, "Time Series")
    End Sub
End Class
