Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

' Stand-in for Atalasoft DotImage's codecs: PDF pages are rendered by StubPages (pdftoppm), TIFFs
' are joined by tiffcp and given their resolution by tiffset.
Namespace Atalasoft.Imaging.Codec

    Public Class RegisteredDecoders
        ''' <summary>Workspace and WorkspaceViewer render PDFs with the PdfDecoder added last.</summary>
        Public Shared ReadOnly Property Decoders As New List(Of Pdf.PdfDecoder)
    End Class

    ''' <summary>Unset (0), the pages keep what libgdiplus wrote.</summary>
    Public Enum TiffCompression
        JpegCompression = 5
    End Enum

    Public Class TiffEncoder
        Public Property Compression As TiffCompression
        Public Property JpegQuality As Integer = 80

        ''' <summary>
        ''' Writes the pages as one TIFF. libgdiplus writes single pages without a resolution, so each
        ''' page is written alone, tiffcp joins (and compresses) them, and tiffset sets each resolution.
        ''' </summary>
        Friend Sub Save(ByVal pages As IList(Of Bitmap), ByVal fileName As String)
            Dim tempDir As String = StubSupport.StubPages.TempPath("")
            Directory.CreateDirectory(tempDir)
            Try
                Dim args As New List(Of String)
                If Compression = TiffCompression.JpegCompression Then
                    ' JPEG needs a strip height that is a multiple of 16.
                    args.AddRange({"-c", "jpeg:" & JpegQuality, "-r", "64"})
                End If
                For i As Integer = 0 To pages.Count - 1
                    Dim part As String = Path.Combine(tempDir, "p" & i.ToString("D5") & ".tif")
                    pages(i).Save(part, ImageFormat.Tiff)
                    args.Add(part)
                Next
                Dim target As String = Path.Combine(tempDir, "out.tif")
                args.Add(target)
                StubSupport.StubPages.RunTool("tiffcp", args)
                Dim inv = Globalization.CultureInfo.InvariantCulture
                For i As Integer = 0 To pages.Count - 1
                    ' tiffset takes one tag a call.
                    For Each tag As String() In {({"XResolution", pages(i).HorizontalResolution.ToString(inv)}),
                                                 ({"YResolution", pages(i).VerticalResolution.ToString(inv)}),
                                                 ({"ResolutionUnit", "2"})}
                        StubSupport.StubPages.RunTool("tiffset", {"-d", i.ToString(), "-s", tag(0), tag(1), target})
                    Next
                Next
                File.Copy(target, fileName, True)
            Finally
                Directory.Delete(tempDir, True)
            End Try
        End Sub
    End Class

End Namespace

Namespace Atalasoft.Imaging.Codec.Pdf

    Public Class PdfDecoder
        ''' <summary>Dots per inch at which PDF pages are rendered.</summary>
        Public Property Resolution As Integer = 96
        Public Property Password As String

        Public Sub Dispose()
        End Sub
    End Class

End Namespace
