Imports System.Reflection

' The tests drive forms: one at a time, on one thread.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal dialogs (InputBox, MessageBox, SaveFileDialog, print preview) that the code under test
''' opens, in order, from a timer that runs inside their modal loops. Message box texts are kept in Messages.
''' </summary>
Friend Class DialogDriver
    Implements IDisposable

    Private WithEvents tmr As New Timer With {.Interval = 150}
    Private ReadOnly Steps As New Queue(Of Func(Of Form, Boolean))
    Friend ReadOnly Messages As New List(Of String)

    Friend Sub New(ByVal ParamArray _Steps As Func(Of Form, Boolean)())
        For Each s In _Steps
            Steps.Enqueue(s)
        Next
        tmr.Start()
    End Sub

    Friend ReadOnly Property Done As Boolean
        Get
            Return Steps.Count = 0
        End Get
    End Property

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmr.Tick
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f.Modal Then top = f
        Next
        If top Is Nothing OrElse Loading(top) Then Exit Sub
        Dim txt = top.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If txt IsNot Nothing Then Messages.Add(CStr(txt.GetValue(top)))
        If Steps.Count > 0 AndAlso Steps.Peek()(top) Then
            Steps.Dequeue()
        ElseIf txt IsNot Nothing Then
            top.DialogResult = DialogResult.OK      ' an unexpected message box: note it and go on
        End If
    End Sub

    ''' <summary>True while the form's own Load handler runs: Mono shows a modal form before its Load, and a DoEvents there
    ''' runs this timer, so a step waits until Load has filled the form.</summary>
    Friend Shared Function Loading(ByVal f As Form) As Boolean
        Return New StackTrace().GetFrames().Any(Function(fr) fr.GetMethod().DeclaringType Is f.GetType() AndAlso fr.GetMethod().Name.EndsWith("_Load"))
    End Function

    ''' <summary>An InputBox: type the answer and press OK.</summary>
    Friend Shared Function Input(ByVal answer As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim tb As TextBox = AllControls(f).OfType(Of TextBox).FirstOrDefault
                   If tb Is Nothing OrElse f.GetType.Name.Contains("MessageBox") Then Return False
                   tb.Text = answer
                   f.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    ''' <summary>A message box: press its first button.</summary>
    Friend Shared Function Ok() As Func(Of Form, Boolean)
        Return Function(f As Form)
                   If Not f.GetType.Name.Contains("MessageBox") Then Return False
                   f.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    ''' <summary>A save-file dialog: type the full path and press Save.</summary>
    Friend Shared Function SaveAs(ByVal path As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim save As Button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                   If save Is Nothing Then Return False
                   Dim name As ComboBox = AllControls(f).OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList)
                   name.Text = path
                   save.PerformClick()
                   Return True
               End Function
    End Function

    Friend Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each x As Control In c.Controls
            list.Add(x)
            list.AddRange(AllControls(x))
        Next
        Return list
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub
End Class

Friend Module Ui
    ''' <summary>Pumps messages until done() or the timeout.</summary>
    Friend Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim t As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > t Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function
End Module
