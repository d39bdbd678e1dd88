' Puts a ZedGraph pane or a bitmap on the Windows clipboard as an enhanced metafile. Each
' CopyToClip overload records a metafile against GraphForm's device context, draws into it, and
' passes it to PutImageOnClipboard. PutImageOnClipboard takes the EMF handle, copies it and gives
' the copy to the clipboard through user32 and gdi32 calls. Under Mono both overloads fall back to
' Clipboard.SetImage with a bitmap.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging


Public Class ClipboardMetafileHelper

    <DllImport("user32.dll", EntryPoint:="OpenClipboard", ExactSpelling:=True, SetLastError:=True)> Public Shared Function OpenClipboard(ByVal hWnd As IntPtr) As Boolean

    End Function

    <DllImport("user32.dll", EntryPoint:="EmptyClipboard", ExactSpelling:=True, SetLastError:=True)> Public Shared Function EmptyClipboard() As Boolean

    End Function

    <DllImport("user32.dll", EntryPoint:="SetClipboardData", ExactSpelling:=True, SetLastError:=True)> Public Shared Function SetClipboardData(ByVal uFormat As Integer, ByVal hWnd As IntPtr) As IntPtr

    End Function

    <DllImport("user32.dll", EntryPoint:="CloseClipboard", ExactSpelling:=True, SetLastError:=True)> Public Shared Function CloseClipboard() As Boolean

    End Function

    <DllImport("gdi32.dll", EntryPoint:="CopyEnhMetaFileA", ExactSpelling:=True, SetLastError:=True)> Public Shared Function CopyEnhMetaFile(ByVal hemfSrc As IntPtr, ByVal hNULL As IntPtr) As IntPtr

    End Function

    <DllImport("gdi32.dll", EntryPoint:="DeleteEnhMetaFile", ExactSpelling:=True, SetLastError:=True)> Public Shared Function DeleteEnhMetaFile(ByVal hemfSrc As IntPtr) As Boolean

    End Function

    ''' <summary>
    ''' Returns True only when SetClipboardData returns the same handle it was given. Any exception
    ''' is reported through ErrorMsg and yields False. Once OpenClipboard succeeds, the clipboard is
    ''' closed even if emptying it fails.
    ''' </summary>
    Public Shared Function PutImageOnClipboard(ByVal hWnd As IntPtr, ByVal mf As Metafile) As Boolean

        Try
            Dim bResult As Boolean = Nothing
            bResult = False

            ' Get the enhanced metafile handle
            Dim hEmf As IntPtr = mf.GetHenhmetafile() ' invalidates mf

            If ((Not (hEmf.Equals(New IntPtr(0))))) Then

                ' A metafile must be closed before it is used
                Dim hEmfClone As IntPtr = CopyEnhMetaFile(hEmf, New IntPtr(0))

                If ((Not (hEmfClone.Equals(New IntPtr(0))))) Then

                    If (OpenClipboard(hWnd)) Then

                        If (EmptyClipboard()) Then

                            ' 14 is the standard CF_ENHMETAFILE clipboard format. On success the
                            ' clipboard owns hEmfClone, so it is not deleted here.
                            Dim hRes As IntPtr = SetClipboardData(14, hEmfClone)
                            bResult = hRes.Equals(hEmfClone)

                        End If
                        CloseClipboard()

                    End If

                End If

                ' Frees the handle taken from mf, while the clone stays with the clipboard.
                DeleteEnhMetaFile(hEmf)

            End If

            Return bResult
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try

    End Function

    Public Shared Sub CopyToClip(ByVal ZedGraphPane As ZedGraph.GraphPane)

        'Mono has no Windows clipboard API (user32/gdi32): the graph goes on the clipboard as a bitmap
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Clipboard.SetImage(ZedGraphPane.GetImage) : Exit Sub

        Dim g As Graphics = GraphForm.CreateGraphics

        Dim newDC As IntPtr = g.GetHdc

        ' GraphForm's screen DC serves only as the reference device for the metafile's resolution
        ' and bounds.
        Dim mf As New Metafile(newDC, EmfType.EmfOnly)

        ' The DC is released as soon as the metafile exists, because it is not needed for
        ' recording.
        g.ReleaseHdc(newDC)

        g.Dispose()

        ' Drawing through g2 records into the metafile. g2 must be disposed before GetHenhmetafile
        ' can take the handle.
        Dim g2 As Graphics = Graphics.FromImage(mf)

        ZedGraphPane.Draw(g2)

        g2.Dispose()

        ' The Boolean result is discarded, so a failed copy passes silently.
        PutImageOnClipboard(GraphForm.Handle, mf)

    End Sub

    Public Shared Sub CopyToClip(ByVal PageImage As System.Drawing.Bitmap)

        ' Same Mono fallback as the ZedGraph overload.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Clipboard.SetImage(PageImage) : Exit Sub

        Dim g As Graphics = GraphForm.CreateGraphics

        Dim newDC As IntPtr = g.GetHdc

        Dim mf As New Metafile(newDC, EmfType.EmfOnly)

        g.ReleaseHdc(newDC)

        g.Dispose()

        Dim g2 As Graphics = Graphics.FromImage(mf)

        ' Drawn at the origin, so the metafile wraps the raster image rather than vector drawing.
        g2.DrawImage(PageImage, 0, 0)


        g2.Dispose()

        PutImageOnClipboard(GraphForm.Handle, mf)

    End Sub


End Class
