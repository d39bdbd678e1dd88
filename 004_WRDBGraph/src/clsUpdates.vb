Imports System.Reflection
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class clsUpdates

    '*************************** PRIVATE VARIABLES *************************
#Region "Variables"

    Private _BaseName As String            'base name of program (e.g. "WRDBGraphSetup_v2.2.6192.30279")
    Private _WebsiteURL As String          'URL to website where app can be downloaded (if the auto-download of updated setup file fails)

#End Region
    'END OF PRIVATE VARIABLES

    '************************** PUBLIC FUNCTIONS ***************************
#Region "Public Functions"

    Sub New(ByVal BaseName As String, ByVal WebsiteURL As String)

        _BaseName = BaseName
        _WebsiteURL = WebsiteURL

    End Sub

    Friend Event Progress(ByVal Value As Integer, ByVal MaxValue As Integer, ByVal Text As String)
    Friend Event ProgressComplete()

    ''' <summary>
    ''' Checks to see if any updates to the program are available.
    ''' </summary>
    ''' <returns>False if no updates are available.</returns>
    ''' <remarks>This should be called at program startup AND when the user chooses to check
    ''' for updates from the help menu.</remarks>
    Friend Function UpdatesInstalled(ByVal UpdateLocation As String, ByVal ShowIsUpdatedMsg As Boolean, ByRef ShutdownCommandline As String) As Boolean

        Try

            ShutdownCommandline = ""

            RaiseEvent Progress(0, 100, "Checking for updates...")

            'get list of programs in updates location
            Dim DirList As New List(Of String)

            Dim location As String
            If UpdateLocation.Contains("/") Then
                location = UpdateLocation

                'the following lines were needed to query a directory listing from my.computer.Network.DownloadFile
                If Not location.ToUpper.StartsWith("HTTP://") AndAlso Not location.ToUpper.StartsWith("HTTPS://") Then location = "http://" & location
                If Not location.EndsWith("/") Then location &= "/"
                Dim Request As HttpWebRequest = WebRequest.Create(location)

                With Request
                    Using Response As HttpWebResponse = .GetResponse
                    Dim dataStream As Stream = Response.GetResponseStream()

                    ' Open the stream using a StreamReader for easy access.
                    Dim reader As New StreamReader(dataStream)

                    ' Read the content.
                    Dim responseFromServer As String = reader.ReadToEnd()

                    'search for <a>-tags on page
                    Dim p As String = "<a.*?href=[""'](?<url>.*?)[""'].*?>(?<name>.*?)</a>"
                    Dim Regex As Regex = New Regex(p, RegexOptions.IgnoreCase)

                    For Each Match As Match In Regex.Matches(responseFromServer)
                        If Match.Success Then
                            DirList.Add(Match.Groups("name").Value)
                        End If
                    Next

                    ' Cleanup the streams.
                    reader.Close()
                    reader.Dispose()
                    dataStream.Dispose()
                    End Using
                End With 'Request
                'END OF WORKAROUND OF my.computer.network.downloadfile
            Else
                location = UpdateLocation
                If Not location.EndsWith("\") Then location &= "\"

                If Not My.Computer.FileSystem.DirectoryExists(location) Then
                    RaiseEvent ProgressComplete()
                    MessageBox.Show(String.Format("The update location you specified ({0}) does not exist. Please check your project preferences.", location), "Program Update", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Else
                    For Each fileName As String In My.Computer.FileSystem.GetFiles(location, _
                                                                                   FileIO.SearchOption.SearchTopLevelOnly, _
                                                                                   String.Format("Setup {0} *.exe*", _BaseName))
                        DirList.Add(Path.GetFileName(fileName))
                    Next
                End If
            End If

            'get version info for current application
            Dim appVersion As System.Version = Assembly.GetExecutingAssembly.GetName.Version
            Dim highestVersion As New System.Version(0, 0, 0, 0)
            Dim majorVersion As New System.Version(0, 0, 0, 0)
            Dim majorUpdateAvailable As Boolean = False
            Dim newerFile As String = ""

            'loop through setup files
            '(NOTE: loop through twice, first looking for files with _rename suffix and second without)
            For i As Integer = 1 To 2
                For Each item As String In DirList
                    If item Like String.Format("Setup {0} *.exe{1}", _BaseName, Choose(i, "_rename", "")) Then
                        Dim setupFileClean As String = item.Split(".")(0)
                        Dim setupVersion As String = setupFileClean.Split(" ")(2)

                        'skip if version format is invalid (check if version is all numbers)
                        Dim vers() As String = setupVersion.Split("_")
                        Dim skipItem As Boolean = False
                        For Each vv As String In vers
                            If Not IsNumeric(vv) Then skipItem = True
                        Next
                        If skipItem = True Then Continue For

                        'create Version variable for current setup file (version here only reads the first few blocks - don't try to do actual version comparisons with this)
                        Dim newFileVersion As System.Version
                        Select Case vers.Length - 1
                            Case 0
                                newFileVersion = New System.Version(vers(0), 0)
                            Case 1
                                newFileVersion = New System.Version(vers(0), vers(1))
                            Case 2
                                newFileVersion = New System.Version(vers(0), vers(1), vers(2))
                            Case 3
                                newFileVersion = New System.Version(vers(0), vers(1), vers(2), vers(3))
                            Case Else
                                newFileVersion = New System.Version(0)
                        End Select

                        If newFileVersion.CompareTo(highestVersion) > 0 And newFileVersion.ToString(2) = appVersion.ToString(2) Then
                            'version is higher than current highest compatible version, so set highestVersion to it
                            highestVersion = newFileVersion
                            newerFile = item
                        End If
                        If newFileVersion.CompareTo(majorVersion) > 0 Then
                            If New System.Version(newFileVersion.ToString(2)).CompareTo(New System.Version(appVersion.ToString(2))) > 0 Then
                                majorVersion = newFileVersion
                                majorUpdateAvailable = True
                            End If
                        End If
                    End If
                Next
            Next

            If highestVersion.CompareTo(appVersion) > 0 Then
                'newer version is available (in local directory same as current program version but with higher revision/build numbers)

                Dim msg As String = String.Format("A new version of {0} is available (Version {1}). Do you want to download and install the update ({0} will automatically shut down and restart, however you must be sure that all applications that reference the libraries associated with {0} are also shut down)?{2}{2}You can configure the program to turn off automatic updates.", _BaseName, highestVersion, vbCr)
                Dim ProgDir As String = My.Application.Info.DirectoryPath 'folder of current exe

                RaiseEvent ProgressComplete()

                If MessageBox.Show(msg, "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                    'continue
                    Dim Success As Boolean = True
                    Dim DLScript As String = String.Empty
                    Dim FilePath1 As String = String.Empty
                    DLScript = My.Computer.FileSystem.SpecialDirectories.Temp & "\Install.vbs"
                    Dim UpdateDir As String = ProgDir & "\Setup Files"
                    If Not My.Computer.FileSystem.DirectoryExists(UpdateDir) Then My.Computer.FileSystem.CreateDirectory(UpdateDir)
                    Dim setupFileInProgDirCt As Integer = My.Computer.FileSystem.GetFiles(UpdateDir, FileIO.SearchOption.SearchTopLevelOnly, String.Format("Setup {0}*.exe", _BaseName)).Count
                    Dim DLScriptHandle As New StreamWriter(DLScript, False)
                    DLScriptHandle.WriteLine("set shell=createobject(""wscript.shell"")")

                    If DownloadFile(UpdateLocation, UpdateDir, newerFile) Then
                        DLScriptHandle.WriteLine("shell.run '''{0}\{1}'' /SP /SILENT /NOICONS /TYPE=update /DIR=''{2}''',1,true".Replace("'", """"), UpdateDir, newerFile.Replace("_rename", ""), ProgDir)
                    Else
                        Success = False
                    End If
                    DLScriptHandle.WriteLine("shell.run '''{0}\{1}.exe'''".Replace("'", """"), ProgDir, _BaseName)
                    DLScriptHandle.Close()
                    DLScriptHandle.Dispose()
                    If Success Then
                        If System.Diagnostics.Debugger.IsAttached Then
                            MessageBox.Show("Because debugger is being used, will not install updates. Script file is: " & DLScript)
                            Return False
                        Else
                            ShutdownCommandline = """" & DLScript & """"
                            Return True 'True here tells program to shutdown - a user prompt is shown instructing the user to let the program restart on its own (the program will close itself and let newly added script).
                        End If
                    ElseIf MessageBox.Show(String.Format("Unable to download new setup file from Update Location specified in program preferences ({0}); do you want to download and install the updates manually?", UpdateLocation), "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                        System.Diagnostics.Process.Start(_WebsiteURL)
                    End If
                End If
            Else
                If ShowIsUpdatedMsg = True Then
                    RaiseEvent ProgressComplete()
                    Application.DoEvents()
                    MessageBox.Show(String.Format("No updates are available for this version of {0}; your version ({1}) is up-to-date!", _BaseName, appVersion), "Check for Updates", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            If majorUpdateAvailable Then
                'check if user already chose to "ignore upgrades" for this version
                Dim IgnoreUpgrade As Boolean = modCommon.TestNull(GetSetting("WRDBGRAPH", "IgnoreUpgrade", majorVersion.ToString(2), ""), False)
                If Not IgnoreUpgrade Then
                    Select Case MessageBox.Show(String.Format("Attention: a major upgrade for {0} is available (Version {1}) but cannot be automatically updated. Do you want to download and install the new version manually (if you have not already done so)? Note that the new and current versions will coexist on your computer.{2}{2}  - Click Yes to open Internet browser to application download page{2}  - Click No to continue without updating{2}  - Click Cancel to stop being reminded about this new major version", _BaseName, majorVersion.ToString(2), vbCr), "Notice", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                        Case Windows.Forms.DialogResult.Yes
                            System.Diagnostics.Process.Start(_WebsiteURL)
                        Case Windows.Forms.DialogResult.No
                            'do nothing
                        Case Windows.Forms.DialogResult.Cancel
                            SaveSetting("WRDBGRAPH", "IgnoreUpgrade", majorVersion.ToString(2), "true")
                    End Select
                End If
            End If

            Return False 'updateProgramExit = False

        Catch ex As Exception
            'This error handling will be called if there is a problem with the internet connection, or if
            'the update website can't be read. The program should be allowed to run without the auto-updater
            'in this case.
            If MessageBox.Show(String.Format("Unable to download new setup file from Update Location specified in program preferences ({0}); do you want to download and install the updates manually?{1}{1}(The detailed error message was: {2}){1}{1}If this message reoccurs, you can disable automatic checking for updates under program preferences.", UpdateLocation, vbCr, ex.Message), "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                System.Diagnostics.Process.Start(_WebsiteURL)
                Exit Try
            End If

        Finally
            RaiseEvent ProgressComplete()
        End Try

    End Function

    ''' <summary>
    ''' Downloads a file from SourcePath to DestPath.
    ''' </summary>
    ''' <param name="SourcePath">The folder to look for the specified file.</param>
    ''' <param name="DestPath">The folder where the file should be copied to.</param>
    ''' <param name="FileName">The name of the file to download; the downloaded file will be stored this same name in DestPath.</param>
    ''' <returns>True if the file was downloaded successfully.</returns>
    Friend Function DownloadFile(ByVal SourcePath As String, ByVal DestPath As String, ByVal FileName As String) As Boolean

        RaiseEvent Progress(0, 100, String.Format("Downloading {0} from {1}", FileName, SourcePath))

        Dim FileWriter1 As FileStream = Nothing 'used to write DL'd file to disk
        Dim FileReader1 As Stream = Nothing 'used to read DL

        Try
            If Not DestPath.EndsWith("\") Then DestPath &= "\"

            If SourcePath.Contains("/") Then
                'must use a web request if source is a URL (indicated by / rather than \)

                'get URL
                Dim location As String = SourcePath
                If Not location.ToUpper.StartsWith("HTTP://") AndAlso Not location.ToUpper.StartsWith("HTTPS://") Then location = "http://" & location
                If Not location.EndsWith("/") Then location &= "/"

                'get file size
                Dim fi As System.Net.HttpWebRequest

                fi = WebRequest.Create(location & FileName)
                fi.Proxy = System.Net.WebRequest.DefaultWebProxy
                fi.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                fi.Method = "HEAD"
                fi.Timeout = 15000

                Dim Response As System.Net.WebResponse = fi.GetResponse()
                Dim fileSize As Long = 0
                Long.TryParse(Response.Headers.Get("Content-Length"), fileSize)
                Response.Close()

                'open the file from the web (as a stream)
                Dim request As HttpWebRequest = CType(WebRequest.Create(New Uri(location & FileName)), HttpWebRequest)
                With request
                    .Timeout = 15000

                    'try to access file online
                    Dim response2 As WebResponse = Nothing
                    Try
                        response2 = .GetResponse()
                    Catch ex As Exception
                        Return False
                    End Try

                    'initialize file to save data to (and check to make sure we can create it)
                    FileWriter1 = New FileStream(DestPath & FileName.Replace("_rename", ""), FileMode.Create)

                    'start reading data
                    FileReader1 = response2.GetResponseStream()
                    Dim data(102399) As Byte
                    Dim bytesRead As Integer = FileReader1.Read(data, 0, data.Length)

                    Dim totalBytesRead As Integer = bytesRead
                    While (bytesRead > 0)
                        'write to file
                        FileWriter1.Write(data, 0, bytesRead)
                        'read more data
                        bytesRead = FileReader1.Read(data, 0, data.Length)
                        totalBytesRead += bytesRead
                        If fileSize = 0 Then
                            Application.DoEvents()
                        Else
                            RaiseEvent Progress(totalBytesRead, fileSize, String.Format("Downloading ""{0}"" from ""{1}""", FileName, SourcePath))
                        End If
                    End While
                End With 'Request

            Else

                If Not SourcePath.EndsWith("\") Then SourcePath &= "\"
                If Not My.Computer.FileSystem.DirectoryExists(SourcePath) OrElse
                   Not My.Computer.FileSystem.FileExists(SourcePath & FileName) Then Return False

                My.Computer.FileSystem.CopyFile(SourcePath & FileName, _
                                                DestPath & FileName.Replace("_rename", ""), True)

            End If

            Return True

        Catch ex As Exception
            Return False

        Finally
            'close all files so that they can now be overwritten
            If Not FileWriter1 Is Nothing Then
                FileWriter1.Close()
                FileWriter1.Dispose()
            End If
            If Not FileReader1 Is Nothing Then
                FileReader1.Close()
                FileReader1.Dispose()
            End If
            RaiseEvent ProgressComplete()
            Application.DoEvents()
        End Try

    End Function

#End Region
    'END OF PUBLIC FUNCTIONS

End Class
