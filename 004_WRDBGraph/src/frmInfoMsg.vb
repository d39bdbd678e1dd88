''' <summary>
''' An information message the user may choose not to see again; the choice is kept in the
''' "InfoMsgHidden" settings section under the message title (as frmLayout does for "Page Setup").
''' </summary>
Public Class frmInfoMsg

    Private Const Section As String = "InfoMsgHidden"

    ''' <summary>
    ''' Shows the message (\n, \t and \b escapes and {0}... arguments as in WarningMsg) unless the
    ''' user has hidden messages with this title.
    ''' </summary>
    Friend Shared Sub ShowInfoMsg(ByVal Title As String, ByVal Fmt As String, ByVal ParamArray Args() As Object)
        If CBool(GetSetting("WRDBGRAPH", Section, Title, "False")) Then Exit Sub
        Dim Msg As String = StringFormat(Fmt)
        If Args IsNot Nothing AndAlso Args.Length > 0 Then Msg = String.Format(Msg, Args)
        With New frmInfoMsg
            .Text = Title
            .lblMessage.Text = Msg
            .ShowDialog(GraphForm)
            If .chkHide.Checked Then SaveSetting("WRDBGRAPH", Section, Title, "True")
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Shows every hidden message again.
    ''' </summary>
    Friend Shared Sub ResetAllInfoMsgs()
        Try
            DeleteSetting("WRDBGRAPH", Section)
        Catch ex As Exception
            'no messages were hidden
        End Try
    End Sub

End Class
