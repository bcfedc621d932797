Imports System.Drawing
Imports Atalasoft.Imaging.Codec
Imports Atalasoft.Imaging.ImageProcessing

' Stand-in for Atalasoft DotImage's images and workspace: pages are System.Drawing Bitmaps loaded
' by StubPages, commands are ImageProcessing's, TIFFs are written by Codec's TiffEncoder.
Namespace Atalasoft.Imaging

    Public Enum ResolutionUnit
        DotsPerInch
    End Enum

    Public Structure Dpi
        Friend ReadOnly X As Double, Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal units As ResolutionUnit)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    ''' <summary>One page image: a 24 bpp Bitmap.</summary>
    Public Class AtalaImage
        Friend Property Bitmap As Bitmap

        Friend Sub New(ByVal bitmap As Bitmap)
            Me.Bitmap = bitmap
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return Bitmap.Width
            End Get
        End Property

        Public ReadOnly Property Size As Size
            Get
                Return Bitmap.Size
            End Get
        End Property

        Public WriteOnly Property Resolution As Dpi
            Set(ByVal value As Dpi)
                Bitmap.SetResolution(CSng(value.X), CSng(value.Y))
            End Set
        End Property

        Public Sub Save(ByVal fileName As String, ByVal encoder As TiffEncoder, ByVal progress As Object)
            encoder.Save({Bitmap}, fileName)
        End Sub

        Public Sub Dispose()
            Bitmap.Dispose()
        End Sub
    End Class

    Public Class ImageCollection
        Inherits System.Collections.ObjectModel.Collection(Of AtalaImage)

        ''' <summary>Adds every page of the file, loaded as LoadFile loads it.</summary>
        Friend Sub Open(ByVal fileName As String)
            For Each bmp As Bitmap In LoadFile(fileName)
                Add(New AtalaImage(bmp))
            Next
        End Sub

        ''' <summary>Every page of the file; a PDF is rendered with the last registered PdfDecoder's Resolution and Password.</summary>
        Friend Shared Function LoadFile(ByVal fileName As String) As List(Of Bitmap)
            Dim dec As Codec.Pdf.PdfDecoder = If(RegisteredDecoders.Decoders.LastOrDefault(), New Codec.Pdf.PdfDecoder())
            Return StubSupport.StubPages.LoadPages(fileName, dec.Resolution, dec.Password)
        End Function

        Friend Sub DisposeAll()
            For Each img As AtalaImage In Me
                img.Dispose()
            Next
            Clear()
        End Sub
    End Class

    ''' <summary>The pages of a file, with a current one (Image) that ApplyCommand changes.</summary>
    Public Class Workspace
        Public ReadOnly Property Images As New ImageCollection()
        Public Property Image As AtalaImage

        Public Sub Open(ByVal fileName As String)
            Images.Open(fileName)
        End Sub

        Public Sub ApplyCommand(ByVal command As ImageCommand)
            Dim old As Bitmap = Image.Bitmap
            Image.Bitmap = command.Apply(old)
            Image.Bitmap.SetResolution(old.HorizontalResolution, old.VerticalResolution)
            old.Dispose()
        End Sub

        ''' <summary>Writes all pages as one TIFF.</summary>
        Public Sub Save(ByVal fileName As String, ByVal encoder As TiffEncoder)
            encoder.Save(Images.Select(Function(img) img.Bitmap).ToList(), fileName)
        End Sub

        Public Sub Dispose()
            Images.DisposeAll()
        End Sub
    End Class

End Namespace
