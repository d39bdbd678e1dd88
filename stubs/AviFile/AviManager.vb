' Stand-in for the AviFile library (a wrapper of Windows' AVIFile API, which can't be had here).
' AviManager opens a new .avi file; AddVideoStream gives a VideoStream whose frames (bitmaps of the
' first frame's size) are written as an uncompressed 24-bit RIFF AVI with an idx1 index, which any
' player reads. Only writing new files is done; compression is not (the flag is ignored).
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Public Class AviManager

    Private ReadOnly _File As FileStream
    Private ReadOnly _Writer As BinaryWriter
    Private _Stream As VideoStream

    ''' <summary>Creates the file FileName (Open must be False: existing files are not read).</summary>
    Public Sub New(ByVal FileName As String, ByVal Open As Boolean)
        If Open Then Throw New NotSupportedException("Opening existing AVI files is not supported.")
        _File = New FileStream(FileName, FileMode.Create, FileAccess.ReadWrite)
        _Writer = New BinaryWriter(_File)
    End Sub

    ''' <summary>Adds the video stream, FrameRate frames per second, with FirstFrame as its first frame.</summary>
    Public Function AddVideoStream(ByVal IsCompressed As Boolean, ByVal FrameRate As Double, ByVal FirstFrame As Bitmap) As VideoStream
        If _Stream IsNot Nothing Then Throw New InvalidOperationException("Only one video stream is supported.")
        _Stream = New VideoStream(_Writer, FrameRate, FirstFrame.Width, FirstFrame.Height)
        _Stream.AddFrame(FirstFrame)
        Return _Stream
    End Function

    ''' <summary>Writes the index and the frame counts and closes the file.</summary>
    Public Sub Close()
        If _Stream IsNot Nothing Then _Stream.Finish()
        _Writer.Close()
    End Sub

End Class

Public Class VideoStream

    Private ReadOnly _W As BinaryWriter
    Private ReadOnly _Width As Integer, _Height As Integer, _RowSize As Integer
    Private ReadOnly _FrameRate As Double
    Private ReadOnly _Offsets As New List(Of Long)
    Private _MoviPos As Long
    Private _TotalFramesPos As Long, _LengthPos As Long

    Friend Sub New(ByVal Writer As BinaryWriter, ByVal FrameRate As Double, ByVal Width As Integer, ByVal Height As Integer)
        _W = Writer
        _FrameRate = If(FrameRate > 0, FrameRate, 1)
        _Width = Width
        _Height = Height
        _RowSize = (Width * 3 + 3) And Not 3
        WriteHeaders()
    End Sub

    Public ReadOnly Property CountFrames As Integer
        Get
            Return _Offsets.Count
        End Get
    End Property

    Public ReadOnly Property FrameRate As Double
        Get
            Return _FrameRate
        End Get
    End Property

    Private ReadOnly Property FrameSize As Integer
        Get
            Return _RowSize * _Height
        End Get
    End Property

    Private Sub FourCC(ByVal s As String)
        _W.Write(System.Text.Encoding.ASCII.GetBytes(s))
    End Sub

    Private Sub WriteHeaders()
        FourCC("RIFF") : _W.Write(0) : FourCC("AVI ")
        FourCC("LIST") : _W.Write(4 + 8 + 56 + 8 + 4 + 8 + 56 + 8 + 40) : FourCC("hdrl")
        FourCC("avih") : _W.Write(56)
        _W.Write(CInt(Math.Round(1000000 / _FrameRate)))   'microseconds per frame
        _W.Write(CInt(Math.Min(FrameSize * _FrameRate, Integer.MaxValue)))  'max bytes per second
        _W.Write(0)                                         'padding granularity
        _W.Write(&H10)                                      'AVIF_HASINDEX
        _TotalFramesPos = _W.BaseStream.Position
        _W.Write(0)                                         'total frames
        _W.Write(0)                                         'initial frames
        _W.Write(1)                                         'streams
        _W.Write(FrameSize)                                 'suggested buffer size
        _W.Write(_Width) : _W.Write(_Height)
        _W.Write(0) : _W.Write(0) : _W.Write(0) : _W.Write(0)
        FourCC("LIST") : _W.Write(4 + 8 + 56 + 8 + 40) : FourCC("strl")
        FourCC("strh") : _W.Write(56)
        FourCC("vids") : FourCC("DIB ")
        _W.Write(0)                                         'flags
        _W.Write(0)                                         'priority, language
        _W.Write(0)                                         'initial frames
        _W.Write(1000)                                      'scale
        _W.Write(CInt(Math.Round(_FrameRate * 1000)))       'rate (rate / scale = frames per second)
        _W.Write(0)                                         'start
        _LengthPos = _W.BaseStream.Position
        _W.Write(0)                                         'length in frames
        _W.Write(FrameSize)                                 'suggested buffer size
        _W.Write(-1)                                        'quality
        _W.Write(0)                                         'sample size
        _W.Write(0S) : _W.Write(0S) : _W.Write(CShort(_Width)) : _W.Write(CShort(_Height))
        FourCC("strf") : _W.Write(40)
        _W.Write(40) : _W.Write(_Width) : _W.Write(_Height)   'BITMAPINFOHEADER, bottom-up rows
        _W.Write(1S) : _W.Write(24S)
        _W.Write(0) : _W.Write(FrameSize) : _W.Write(0) : _W.Write(0) : _W.Write(0) : _W.Write(0)
        FourCC("LIST") : _W.Write(0) : _MoviPos = _W.BaseStream.Position : FourCC("movi")
    End Sub

    ''' <summary>Adds one frame; a bitmap of another size is scaled to the stream's size.</summary>
    Public Sub AddFrame(ByVal Frame As Bitmap)
        Using bmp As New Bitmap(_Width, _Height, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(Frame, 0, 0, _Width, _Height)
            End Using
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, _Width, _Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim row(_RowSize - 1) As Byte
            _Offsets.Add(_W.BaseStream.Position)
            FourCC("00db") : _W.Write(FrameSize)
            For y As Integer = _Height - 1 To 0 Step -1
                Marshal.Copy(IntPtr.Add(data.Scan0, y * data.Stride), row, 0, Math.Min(_RowSize, Math.Abs(data.Stride)))
                _W.Write(row)
            Next
            bmp.UnlockBits(data)
        End Using
    End Sub

    Friend Sub Finish()
        Dim MoviEnd As Long = _W.BaseStream.Position
        FourCC("idx1") : _W.Write(_Offsets.Count * 16)
        For Each Offset As Long In _Offsets
            FourCC("00db") : _W.Write(&H10) : _W.Write(CInt(Offset - _MoviPos)) : _W.Write(FrameSize)
        Next
        Dim FileEnd As Long = _W.BaseStream.Position
        _W.Seek(4, SeekOrigin.Begin) : _W.Write(CInt(FileEnd - 8))
        _W.Seek(CInt(_MoviPos - 4), SeekOrigin.Begin) : _W.Write(CInt(MoviEnd - _MoviPos))
        _W.Seek(CInt(_TotalFramesPos), SeekOrigin.Begin) : _W.Write(_Offsets.Count)
        _W.Seek(CInt(_LengthPos), SeekOrigin.Begin) : _W.Write(_Offsets.Count)
        _W.Seek(0, SeekOrigin.End)
    End Sub

End Class
