Imports System.ComponentModel
Imports System.Globalization
Imports System.IO

Namespace Global.WRDB

  ''' <summary>
  ''' Helpers shared by every part (message boxes, null tests, date formats, window positions, paths).
  ''' It lives in namespace WRDB so a plain call such as StringFormat(...) binds here from any WRDB.* namespace.
  ''' </summary>
  Public Module modCommon

    'Tests to see if an object is null/dbnull or nothing
    'if so then it returns the default value
    Public Function TestNull(ByVal Value As Object, ByVal DefaultValue As Object) As Object
        ' An empty string counts as null, so "" also returns DefaultValue.
        If IsDBNull(Value) OrElse IsNothing(Value) OrElse (TypeOf (Value) Is String AndAlso Value = "") Then
            Return DefaultValue
        End If
        Return Value
    End Function

    ''' <summary>The colour saved under its Color.Name: a named colour, or one without a name by its ARGB hex</summary>
    Public Function ColorFromName(ByVal Name As String) As Color
        Dim c As Color = Color.FromName(Name)
        Dim argb As Integer
        If Not c.IsKnownColor AndAlso Integer.TryParse(Name, NumberStyles.HexNumber, CultureInfo.InvariantCulture, argb) Then c = Color.FromArgb(argb)
        Return c
    End Function

    Public Function FormatSQL(ByVal Sql As String) As String
        ' Only uppercase keywords with single spaces on both sides match.
        Return Sql.Replace(" FROM ", vbCrLf & "  FROM ").Replace(" WHERE ", vbCrLf & "  WHERE ").Replace(" AND ", vbCrLf & "    AND ").Replace(" ORDER ", vbCrLf & "  ORDER " _
            ).Replace(" GROUP ", vbCrLf & "  GROUP ").Replace(" LEFT OUTER JOIN ", vbCrLf & "  LEFT OUTER JOIN ").Replace(" UNION ", vbCrLf & "UNION" & vbCrLf)
    End Function

    Public Function MyDateTimeFormat() As String
        Dim format As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        ' The time is appended in 24-hour form, e.g. "03/07/2024 14:05" under en-US.
        Return MyDateFormat() & " HH:mm"

    End Function

    Public Function MyDateFormat() As String
        Dim format As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        ' en-US is forced to MM/dd/yyyy with leading zeros; other cultures use their own short
        ' date pattern.
        Return IIf(Globalization.CultureInfo.CurrentCulture.Name = "en-US", _
                        "MM/dd/yyyy", format.ShortDatePattern)
    End Function

    ''' <summary>Parses a date written in US order (month/day/year) whatever the current culture.</summary>
    Public Function MyCDate(ByVal DateString As String) As Date
        Return Date.Parse(DateString, New CultureInfo("en-US"))
    End Function

    Public Function Proper(ByVal s As String) As String
        Return StrConv(s, VbStrConv.ProperCase)
    End Function

    ''' <summary>Formats the string like String.Format, then turns the escapes \n (new line), \t (tab), \b (bullet) and \\ (backslash) into their characters.</summary>
    Public Function StringFormat(ByVal Format As String, ByVal ParamArray Args() As Object) As String
        Dim s As String = If(Args Is Nothing OrElse Args.Length = 0, Format, String.Format(Format, Args))
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = 0
        While i < s.Length
            If s(i) = "\"c AndAlso i < s.Length - 1 Then
                Select Case s(i + 1)
                    Case "n"c : sb.Append(vbCrLf)
                    Case "t"c : sb.Append(vbTab)
                    Case "b"c : sb.Append(ChrW(&H2022) & " ")
                    Case "\"c : sb.Append("\")
                    Case Else : sb.Append(s(i)) : i -= 1
                End Select
                i += 2
            Else
                sb.Append(s(i))
                i += 1
            End If
        End While
        Return sb.ToString
    End Function

    ''' <summary>Shows an error message, with the exception's message below it when one is given.</summary>
    Public Sub ErrorMsg(Optional ByVal Msg As String = "", Optional ByVal ex As Exception = Nothing)
        Dim s As String = StringFormat(Msg)
        If ex IsNot Nothing Then s &= If(s = "", "", vbCrLf & vbCrLf) & ex.Message
        MessageBox.Show(s, "WRDB Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>Shows a warning (formatted by StringFormat) with OK and Cancel buttons and returns the answer.</summary>
    Public Function WarningMsg(ByVal Format As String, ByVal ParamArray Args() As Object) As DialogResult
        Return MessageBox.Show(StringFormat(Format, Args), "WRDB Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
    End Function

    Public Function Min(Of T As IComparable)(ByVal ParamArray Values() As T) As T
        Dim m As T = Values(0)
        For Each v As T In Values
            If v.CompareTo(m) < 0 Then m = v
        Next
        Return m
    End Function

    Public Function Max(Of T As IComparable)(ByVal ParamArray Values() As T) As T
        Dim m As T = Values(0)
        For Each v As T In Values
            If v.CompareTo(m) > 0 Then m = v
        Next
        Return m
    End Function

    ''' <summary>True when Target equals one of the items.</summary>
    Public Function ItemIn(ByVal Target As Object, ByVal ParamArray Items() As Object) As Boolean
        For Each item As Object In Items
            If Object.Equals(Target, item) OrElse (item IsNot Nothing AndAlso Target IsNot Nothing AndAlso item.ToString = Target.ToString) Then Return True
        Next
        Return False
    End Function

    ''' <summary>True while a control is hosted by a designer.</summary>
    Public Function IsDesignMode(ByVal ctl As Control) As Boolean
        If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then Return True
        Dim c As Control = ctl
        While c IsNot Nothing
            If c.Site IsNot Nothing AndAlso c.Site.DesignMode Then Return True
            c = c.Parent
        End While
        Return False
    End Function

    ''' <summary>Returns FullPath relative to BaseDir (e.g. ..\Data\file.txt), or FullPath when they share no root.</summary>
    Public Function GetRelativePath(ByVal BaseDir As String, ByVal FullPath As String) As String
        Dim sep() As Char = {"\"c, "/"c}
        Dim b() As String = Path.GetFullPath(BaseDir).TrimEnd(sep).Split(sep)
        Dim f() As String = Path.GetFullPath(FullPath).Split(sep)
        Dim n As Integer = 0
        While n < b.Length AndAlso n < f.Length - 1 AndAlso String.Equals(b(n), f(n), StringComparison.OrdinalIgnoreCase)
            n += 1
        End While
        If n = 0 Then Return FullPath
        Dim parts As New List(Of String)
        For i As Integer = n To b.Length - 1
            parts.Add("..")
        Next
        For i As Integer = n To f.Length - 1
            parts.Add(f(i))
        Next
        Return String.Join(Path.DirectorySeparatorChar, parts.ToArray)
    End Function

    ''' <summary>Reads a window position saved by SaveWindowPos from the registry.</summary>
    Public Sub GetWindowPos(ByVal AppName As String, ByVal Section As String, ByRef Left As Integer, ByRef Top As Integer, ByRef Width As Integer, ByRef Height As Integer, ByRef WindowState As FormWindowState)
        Dim key As String = "WindowPos" & If(Section = "", "", "_" & Section)
        Left = CInt(GetSetting(AppName, key, "Left", Left.ToString))
        Top = CInt(GetSetting(AppName, key, "Top", Top.ToString))
        Width = CInt(GetSetting(AppName, key, "Width", Width.ToString))
        Height = CInt(GetSetting(AppName, key, "Height", Height.ToString))
        WindowState = CType(CInt(GetSetting(AppName, key, "WindowState", CInt(WindowState).ToString)), FormWindowState)
    End Sub

    ''' <summary>Places the form where it was last saved, kept on the screen.</summary>
    Public Sub GetWindowPos(ByVal AppName As String, ByVal frm As Form)
        Dim l As Integer = frm.Left, t As Integer = frm.Top, w As Integer = frm.Width, h As Integer = frm.Height
        Dim ws As FormWindowState = frm.WindowState
        GetWindowPos(AppName, frm.Name, l, t, w, h, ws)
        Dim r As Rectangle = Screen.GetWorkingArea(New Point(l, t))
        frm.SetBounds(Math.Max(r.Left, Math.Min(l, r.Right - 50)), Math.Max(r.Top, Math.Min(t, r.Bottom - 50)), w, h)
        If ws <> FormWindowState.Minimized Then frm.WindowState = ws
    End Sub

    Public Sub SaveWindowPos(ByVal AppName As String, ByVal Section As String, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal WindowState As FormWindowState)
        Dim key As String = "WindowPos" & If(Section = "", "", "_" & Section)
        SaveSetting(AppName, key, "Left", Left.ToString)
        SaveSetting(AppName, key, "Top", Top.ToString)
        SaveSetting(AppName, key, "Width", Width.ToString)
        SaveSetting(AppName, key, "Height", Height.ToString)
        SaveSetting(AppName, key, "WindowState", CInt(WindowState).ToString)
    End Sub

    Public Sub SaveWindowPos(ByVal AppName As String, ByVal frm As Form)
        With If(frm.WindowState = FormWindowState.Normal, frm.Bounds, frm.RestoreBounds)
            SaveWindowPos(AppName, frm.Name, .Left, .Top, .Width, .Height, frm.WindowState)
        End With
    End Sub

  End Module

  ''' <summary>Kinds of least-squares fit (modProbability.ComputeLeastSquares); Power and Logarithmic name the
  ''' power curve y = b x^m (Log10), Exponential the curve y = b e^(mx) (SemiLogY).</summary>
  Public Enum enumCurveFit
    Linear = 0
    Log10 = 1
    SemiLogY = 2
    Power = Log10
    Logarithmic = Log10
    Exponential = SemiLogY
  End Enum

  ''' <summary>Result of a least-squares fit.</summary>
  Public Structure structFitStats
    Public NumPoints As Integer
    Public XMin, XMax, YMin, YMax, Slope, Intercept, CorrCoef As Double
  End Structure

End Namespace
