Namespace My

    ''' <summary>
    ''' The program's start (the compiler's My.Application, MyType WindowsForms): frmGraph is the main
    ''' window; a .graph file named on the command line is opened by it (frmGraph.LoadFile)
    ''' and is the group file (title bar, File | Save).
    ''' </summary>
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Dim Form As New Global.WRDB.Graph.frmGraph
            If Me.CommandLineArgs.Count > 0 AndAlso Global.System.IO.File.Exists(Me.CommandLineArgs(0)) Then
                'the group file: its folder is where the tables' relative paths start
                Form.LoadFile = Global.System.IO.Path.GetFullPath(Me.CommandLineArgs(0))
                GroupFileName = Form.LoadFile
            End If
            GraphForm = Form
            Me.MainForm = Form
        End Sub

    End Class

End Namespace
