''' <summary>
''' Help | About: the program's caption and version.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Falls back to the application's product name when no graph form exists; the version
        ' below always comes from the running application.
        Dim Caption As String = CStr(IIf(GraphForm Is Nothing, Application.ProductName, GraphForm.FormCaption))
        Me.Text = "About " & Caption
        lblTitle.Text = Caption
        lblVersion.Text = String.Format("Version {0}", Application.ProductVersion)
        If GraphForm IsNot Nothing AndAlso GraphForm.Icon IsNot Nothing Then picIcon.Image = GraphForm.Icon.ToBitmap
    End Sub

End Class
