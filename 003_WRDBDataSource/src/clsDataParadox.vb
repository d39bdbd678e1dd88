' Converts a .DB binary table into a tab-delimited text file in a WRDB folder under the temp
' directory, then hands that file to the inherited text reader. ExportTable reads the header with
' GetHeader and writes the field names as the first line. It then writes one line per record that
' GetNextRecord leaves in the shared modParadox.mItems list.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Data.Common

Imports WRDB.DataSource.modParadox

Public Class clsDataParadox
    Inherits clsDataText

    ''' <summary>
    ''' Stays empty until the first export chooses a path, so a later Initialize on the same object
    ''' rewrites that same file.
    ''' </summary>
    Private txtFilename As String

    Public Sub New()
        MyBase.New()
        txtFilename = ""
    End Sub

    Public Overrides Sub Initialize(ByVal _Filename As String)
        ' If the export returns False, the text reader is never initialized.
        If Not ExportTable(_Filename, txtFilename) Then Return
        MyBase.Initialize(txtFilename)
    End Sub

    Private Function ExportTable(ByVal PDoxFileName As String, ByRef ExportFileName As String) As Boolean
        Dim fs As FileStream = Nothing
        Dim br As BinaryReader = Nothing
        Dim h As New modParadox.PDoxHeader
        Dim h2 As New modParadox.PDoxHeader2

        Dim lNumRecs As Long = NumRecords(PDoxFileName)
        Dim sw As StreamWriter = Nothing
        Try
            If Not My.Computer.FileSystem.FileExists(PDoxFileName) _
                Then Throw New FileNotFoundException("File not found", PDoxFileName)

            fs = New FileStream(PDoxFileName, _
            FileMode.Open, FileAccess.Read, FileShare.Read, 1024)
            br = New BinaryReader(fs)

            'Open the output file
            Dim TempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\WRDB\"
            If Not My.Computer.FileSystem.DirectoryExists(TempDir) Then My.Computer.FileSystem.CreateDirectory(TempDir)
            ' Example: C:\x\wq.DB exports to <temp>\WRDB\wq.txt. The False argument below
            ' overwrites any existing file.
            If ExportFileName = "" Then ExportFileName = TempDir & Path.ChangeExtension(Path.GetFileName(PDoxFileName), "txt")
            sw = New StreamWriter(ExportFileName, False)

            'Read the binary file header
            If Not GetHeader(br, h, h2) Then Return False

            'Write header line
            For I As Integer = 0 To h.numFields - 1
                If I > 0 Then sw.Write(vbTab)
                sw.Write(h2.fieldName(I))
            Next
            sw.WriteLine()

            'Process each record
            Dim db As New PDoxDataBlock
            Dim vb As Integer = 0
            Dim lRecNo As Integer = 0
            ' A header with no file blocks produces only the field-name line. db and vb go to each
            ' call to carry its place in the file.
            While h.fileBlocks > 0 AndAlso GetNextRecord(br, h, h2, db, vb)

                'Write record
                For I As Integer = 0 To modParadox.mItems.Count - 1
                    If I > 0 Then sw.Write(vbTab)
                    ' Dates are written as MM/dd/yyyy HH:mm and Booleans as 1 or 0; all other
                    ' values use their default text.
                    If TypeOf modParadox.mItems(I) Is Date Then
                        sw.Write(String.Format("{0:MM/dd/yyyy HH:mm}", modParadox.mItems(I)))
                    ElseIf TypeOf modParadox.mItems(I) Is Boolean Then
                        sw.Write(IIf(CBool(modParadox.mItems(I)), "1", "0"))
                    Else
                        sw.Write(modParadox.mItems(I))
                    End If
                Next
                sw.WriteLine()
                lRecNo += 1
            End While
            Return True
        Catch ex As Exception
            ' Any failure, a missing file included, is rethrown with the file name and carries the
            ' original error inside.
            Throw New ApplicationException(String.Format("Unable to export from Paradox file ({0}); the file may be corrupted.", PDoxFileName), ex)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If
            If Not br Is Nothing Then br.Close()
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If
            h = Nothing
            h2 = Nothing
        End Try
    End Function
End Class
