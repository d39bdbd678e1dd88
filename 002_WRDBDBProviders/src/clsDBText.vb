Imports System.Data.SQLite
Imports System.Globalization

''' <summary>
''' A folder of tab-delimited text files used as a database; each file is a table named like [Data#txt].
''' </summary>
''' <remarks>The files are read into an in-memory SQLite database when the connection is created (first line: field names;
''' each column is typed as whole number, number, date or text from its values), so the queries run without the Jet text driver.
''' Changes made through SQL stay in memory and are not written back to the files.</remarks>
Public Class clsDBText
    Inherits clsDBSQLite

    ''' <summary>Keeps the in-memory database alive while clsDB closes its connection after each command</summary>
    Private Keeper As SQLiteConnection

    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBText
        CloneSelf(new_db)
        Return new_db
    End Function

    ''' <summary>Field separator of the files</summary>
    Protected Overridable ReadOnly Property Delimiter As Char
        Get
            Return CChar(vbTab)
        End Get
    End Property

    ''' <summary>Extension of the files that are tables</summary>
    Protected Overridable ReadOnly Property Extension As String
        Get
            Return "txt"
        End Get
    End Property

    Public Overrides Sub CreateConnection()
        If Keeper IsNot Nothing Then Keeper.Dispose()
        Dim uri As String = String.Format("FullUri=file:wrdbtext{0}?mode=memory&cache=shared", Guid.NewGuid.ToString("N"))
        Keeper = New SQLiteConnection(uri)
        Keeper.Open()
        Dim folder As String = DataSource.Replace("\", IO.Path.DirectorySeparatorChar)
        If IO.Directory.Exists(folder) Then
            For Each f As String In IO.Directory.GetFiles(folder, "*." & Extension)
                LoadFile(f)
            Next
        End If
        Connection = New SQLiteConnection(uri)
        CType(Connection, SQLiteConnection).DefaultTimeout = CommandTimeout
    End Sub

    ''' <summary>Splits one line at the delimiter; fields may be wrapped in double quotes ("" inside stands for one quote)</summary>
    Private Function SplitLine(ByVal Line As String) As List(Of String)
        Dim flds As New List(Of String)
        Dim sb As New Text.StringBuilder
        Dim quoted As Boolean = False
        For i As Integer = 0 To Line.Length - 1
            Dim c As Char = Line(i)
            If quoted Then
                If c = """"c AndAlso i < Line.Length - 1 AndAlso Line(i + 1) = """"c Then
                    sb.Append(c) : i += 1
                ElseIf c = """"c Then
                    quoted = False
                Else
                    sb.Append(c)
                End If
            ElseIf c = """"c Then
                quoted = True
            ElseIf c = Delimiter Then
                flds.Add(sb.ToString.Trim) : sb.Clear()
            Else
                sb.Append(c)
            End If
        Next
        flds.Add(sb.ToString.Trim)
        Return flds
    End Function

    ''' <summary>Creates table [Name#ext] from one file and fills it</summary>
    Private Sub LoadFile(ByVal FileName As String)
        Dim lines As New List(Of List(Of String))
        For Each s As String In IO.File.ReadAllLines(FileName)
            If s.Trim <> "" Then lines.Add(SplitLine(s))
        Next
        If lines.Count = 0 Then Exit Sub
        Dim names As List(Of String) = lines(0)
        Dim us As New CultureInfo("en-US")
        Dim types(names.Count - 1) As String
        For j As Integer = 0 To names.Count - 1
            Dim isInt, isNum, isDate As Boolean
            isInt = True : isNum = True : isDate = True
            For i As Integer = 1 To lines.Count - 1
                Dim v As String = If(j < lines(i).Count, lines(i)(j), "")
                If v = "" Then Continue For
                Dim d As Double, n As Integer, dt As Date
                If Not Integer.TryParse(v, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then isInt = False
                If Not Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then isNum = False
                If isNum OrElse Not Date.TryParse(v, us, DateTimeStyles.None, dt) Then isDate = False
            Next
            types(j) = If(isInt, "INT", If(isNum, "DOUBLE", If(isDate, "DATETIME", "TEXT")))
        Next
        Dim table As String = IO.Path.GetFileName(FileName).Replace(".", "#")
        Dim cols As New List(Of String), prms As New List(Of String)
        For j As Integer = 0 To names.Count - 1
            cols.Add(String.Format("[{0}] {1}", names(j), types(j)))
            prms.Add("@p" & j)
        Next
        Using trans As SQLiteTransaction = Keeper.BeginTransaction, cmd As SQLiteCommand = Keeper.CreateCommand
            cmd.CommandText = String.Format("CREATE TABLE [{0}] ({1})", table, String.Join(", ", cols))
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("INSERT INTO [{0}] VALUES ({1})", table, String.Join(", ", prms))
            For i As Integer = 1 To lines.Count - 1
                cmd.Parameters.Clear()
                For j As Integer = 0 To names.Count - 1
                    Dim v As String = If(j < lines(i).Count, lines(i)(j), "")
                    Dim o As Object = DBNull.Value
                    If v <> "" Then
                        Select Case types(j)
                            Case "INT" : o = Integer.Parse(v, CultureInfo.InvariantCulture)
                            Case "DOUBLE" : o = Double.Parse(v, CultureInfo.InvariantCulture)
                            Case "DATETIME" : o = Date.Parse(v, us).ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF") 'as clsDB.DateTime writes SQLite dates
                            Case Else : o = v
                        End Select
                    End If
                    cmd.Parameters.AddWithValue(prms(j), o)
                Next
                cmd.ExecuteNonQuery()
            Next
            trans.Commit()
        End Using
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Keeper IsNot Nothing Then Keeper.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>
''' A folder of comma-delimited files used as a database; each file is a table named like [Data#csv].
''' </summary>
Public Class clsDBCsv
    Inherits clsDBText

    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBCsv
        CloneSelf(new_db)
        Return new_db
    End Function

    Protected Overrides ReadOnly Property Delimiter As Char
        Get
            Return ","c
        End Get
    End Property

    Protected Overrides ReadOnly Property Extension As String
        Get
            Return "csv"
        End Get
    End Property

End Class
