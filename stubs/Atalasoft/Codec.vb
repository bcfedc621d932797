Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace Atalasoft.Imaging.Codec

    ''' <summary>Base of the decoders that can be registered.</summary>
    Public MustInherit Class ImageDecoder
    End Class

    ''' <summary>The registered decoders (RegisteredDecoders.Decoders).</summary>
    Public Class DecoderCollection
        Inherits System.Collections.ObjectModel.Collection(Of ImageDecoder)

        ''' <summary>The PDF decoder registered last, or Nothing.</summary>
        Friend Function LastPdfDecoder() As Pdf.PdfDecoder
            SyncLock Me
                For i As Integer = Count - 1 To 0 Step -1
                    Dim d As Pdf.PdfDecoder = TryCast(Item(i), Pdf.PdfDecoder)
                    If d IsNot Nothing Then Return d
                Next
            End SyncLock
            Return Nothing
        End Function
    End Class

    Public NotInheritable Class RegisteredDecoders
        Private Shared ReadOnly s_decoders As New DecoderCollection()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Decoders As DecoderCollection
            Get
                Return s_decoders
            End Get
        End Property
    End Class

    Public Enum TiffCompression
        [Default] = 0
        NoCompression = 1
        Group3FaxEncoding = 2
        Group4FaxEncoding = 3
        Lzw = 4
        JpegCompression = 5
        Deflate = 6
        PackBits = 7
    End Enum

    ''' <summary>Base of the encoders; writes pages to a file.</summary>
    Public MustInherit Class ImageEncoder

        ''' <summary>
        ''' Writes the pages: a TiffEncoder (or Nothing and a .tif/.tiff name) writes one TIFF
        ''' holding every page. libgdiplus writes single pages only, so each page is written to
        ''' a temporary TIFF and Debian's tiffcp joins (and compresses) them.
        ''' </summary>
        Friend Shared Sub SavePages(ByVal pages As IList(Of Bitmap), ByVal fileName As String, ByVal encoder As ImageEncoder)
            If pages Is Nothing OrElse pages.Count = 0 Then Throw New ArgumentException("No page to save.")
            If String.IsNullOrEmpty(fileName) Then Throw New ArgumentException("No file name given.")
            fileName = OutputPath(fileName)
            Dim ext As String = Path.GetExtension(fileName).ToLowerInvariant()
            Dim tiff As TiffEncoder = TryCast(encoder, TiffEncoder)
            If tiff Is Nothing AndAlso encoder Is Nothing AndAlso (ext = ".tif" OrElse ext = ".tiff") Then
                tiff = New TiffEncoder()
            End If
            If tiff IsNot Nothing Then
                SaveTiff(pages, fileName, tiff)
                Return
            End If
            ' Other formats hold one page: the first.
            Dim fmt As ImageFormat = ImageFormat.Png
            Select Case ext
                Case ".jpg", ".jpeg"
                    fmt = ImageFormat.Jpeg
                Case ".bmp"
                    fmt = ImageFormat.Bmp
                Case ".gif"
                    fmt = ImageFormat.Gif
            End Select
            pages(0).Save(fileName, fmt)
        End Sub

        ''' <summary>A "\" path whose folder exists only with "/" is written there.</summary>
        Private Shared Function OutputPath(ByVal fileName As String) As String
            If fileName.IndexOf("\"c) < 0 Then Return fileName
            Dim dir As String = Path.GetDirectoryName(fileName)
            If String.IsNullOrEmpty(dir) OrElse Directory.Exists(dir) Then Return fileName
            Return fileName.Replace("\"c, "/"c)
        End Function

        Private Shared Sub SaveTiff(ByVal pages As IList(Of Bitmap), ByVal fileName As String, ByVal encoder As TiffEncoder)
            Dim tempDir As String = Path.Combine(Path.GetTempPath(), "stubtiff-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(tempDir)
            Try
                Dim args As New List(Of String)
                Dim comp As String = encoder.TiffcpCompression()
                If comp IsNot Nothing Then
                    args.Add("-c")
                    args.Add(comp)
                    If comp.StartsWith("jpeg") Then
                        ' JPEG needs a strip height that is a multiple of 16.
                        args.Add("-r")
                        args.Add("64")
                    End If
                End If
                For i As Integer = 0 To pages.Count - 1
                    Dim part As String = Path.Combine(tempDir, "p" & i.ToString("D5") & ".tif")
                    pages(i).Save(part, ImageFormat.Tiff)
                    args.Add(part)
                Next
                Dim target As String = Path.Combine(tempDir, "out.tif")
                args.Add(target)
                Dim so As String = "", se As String = ""
                Dim rc As Integer = StubSupport.StubPages.RunTool("tiffcp", args, so, se)
                If rc <> 0 OrElse Not File.Exists(target) Then
                    Throw New IOException("tiffcp failed (exit code " & rc & ") writing " & fileName & ": " & (se & so).Trim())
                End If
                ' libgdiplus writes no resolution: each page gets its own with tiffset.
                For i As Integer = 0 To pages.Count - 1
                    Dim xr As Single = pages(i).HorizontalResolution
                    Dim yr As Single = pages(i).VerticalResolution
                    If xr <= 0 OrElse yr <= 0 Then Continue For
                    Dim inv = Globalization.CultureInfo.InvariantCulture
                    ' tiffset takes one tag a call.
                    Dim tags As String()() = {
                        New String() {"XResolution", xr.ToString(inv)},
                        New String() {"YResolution", yr.ToString(inv)},
                        New String() {"ResolutionUnit", "2"}}
                    For Each tag As String() In tags
                        rc = StubSupport.StubPages.RunTool("tiffset", New String() {"-d", i.ToString(inv), "-s", tag(0), tag(1), target}, so, se)
                        If rc <> 0 Then
                            Throw New IOException("tiffset failed (exit code " & rc & ") on " & fileName & ": " & (se & so).Trim())
                        End If
                    Next
                Next
                If File.Exists(fileName) Then File.Delete(fileName)
                File.Copy(target, fileName)
            Finally
                Try
                    Directory.Delete(tempDir, True)
                Catch
                End Try
            End Try
        End Sub
    End Class

    Public Class TiffEncoder
        Inherits ImageEncoder

        Private m_compression As TiffCompression = TiffCompression.Default
        Private m_jpegQuality As Integer = 80

        Public Sub New()
        End Sub

        Public Sub New(ByVal compression As TiffCompression)
            m_compression = compression
        End Sub

        Public Property Compression As TiffCompression
            Get
                Return m_compression
            End Get
            Set(ByVal value As TiffCompression)
                m_compression = value
            End Set
        End Property

        ''' <summary>JPEG quality, 1 to 100 (used with JpegCompression).</summary>
        Public Property JpegQuality As Integer
            Get
                Return m_jpegQuality
            End Get
            Set(ByVal value As Integer)
                m_jpegQuality = Math.Max(1, Math.Min(100, value))
            End Set
        End Property

        ''' <summary>tiffcp's -c value for the compression, or Nothing to keep what libgdiplus wrote.</summary>
        Friend Function TiffcpCompression() As String
            Select Case m_compression
                Case TiffCompression.NoCompression
                    Return "none"
                Case TiffCompression.Group3FaxEncoding
                    Return "g3"
                Case TiffCompression.Group4FaxEncoding
                    Return "g4"
                Case TiffCompression.Lzw
                    Return "lzw"
                Case TiffCompression.JpegCompression
                    Return "jpeg:" & m_jpegQuality.ToString(Globalization.CultureInfo.InvariantCulture)
                Case TiffCompression.Deflate
                    Return "zip"
                Case TiffCompression.PackBits
                    Return "packbits"
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class

End Namespace

Namespace Atalasoft.Imaging.Codec.Pdf

    ''' <summary>
    ''' Registered in RegisteredDecoders.Decoders, it makes Workspace.Open and WorkspaceViewer.Open
    ''' render PDF pages (through poppler's pdftoppm) at its Resolution, with its Password.
    ''' </summary>
    Public Class PdfDecoder
        Inherits ImageDecoder
        Implements IDisposable

        Friend Const DefaultResolution As Integer = 96

        Private m_resolution As Integer = DefaultResolution
        Private m_password As String = Nothing

        Public Sub New()
        End Sub

        ''' <summary>Dots per inch at which pages are rendered.</summary>
        Public Property Resolution As Integer
            Get
                Return m_resolution
            End Get
            Set(ByVal value As Integer)
                If value <= 0 Then Throw New ArgumentOutOfRangeException("Resolution")
                m_resolution = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return m_password
            End Get
            Set(ByVal value As String)
                m_password = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
