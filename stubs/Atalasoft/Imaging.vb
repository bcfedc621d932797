Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Atalasoft.Imaging.Codec
Imports Atalasoft.Imaging.ImageProcessing

Namespace Atalasoft.Imaging

    Public Enum ResolutionUnit
        Undefined = 0
        DotsPerInch = 1
        DotsPerCentimeter = 2
    End Enum

    ''' <summary>A resolution, X and Y dots per unit.</summary>
    Public Structure Dpi
        Private m_x As Double
        Private m_y As Double
        Private m_units As ResolutionUnit

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal units As ResolutionUnit)
            m_x = x
            m_y = y
            m_units = units
        End Sub

        Public Property X As Double
            Get
                Return m_x
            End Get
            Set(ByVal value As Double)
                m_x = value
            End Set
        End Property

        Public Property Y As Double
            Get
                Return m_y
            End Get
            Set(ByVal value As Double)
                m_y = value
            End Set
        End Property

        Public Property Units As ResolutionUnit
            Get
                Return m_units
            End Get
            Set(ByVal value As ResolutionUnit)
                m_units = value
            End Set
        End Property

        ''' <summary>The resolution in dots per inch.</summary>
        Friend Function ToDotsPerInch(ByVal v As Double) As Single
            If m_units = ResolutionUnit.DotsPerCentimeter Then Return CSng(v * 2.54)
            Return CSng(v)
        End Function

        Public Overrides Function ToString() As String
            Return m_x.ToString(Globalization.CultureInfo.InvariantCulture) & " x " & m_y.ToString(Globalization.CultureInfo.InvariantCulture) & " " & m_units.ToString()
        End Function
    End Structure

    ''' <summary>One page image. The page's pixels are a System.Drawing Bitmap (24 bpp RGB).</summary>
    Public Class AtalaImage
        Implements IDisposable

        Private m_bitmap As Bitmap

        Public Sub New(ByVal bitmap As Bitmap)
            If bitmap Is Nothing Then Throw New ArgumentNullException("bitmap")
            m_bitmap = bitmap
        End Sub

        ''' <summary>Loads the first page of a file (through StubPages, as Workspace.Open does).</summary>
        Public Sub New(ByVal fileName As String)
            Dim pages As List(Of AtalaImage) = ImageCollection.LoadFile(fileName)
            m_bitmap = pages(0).m_bitmap
            For i As Integer = 1 To pages.Count - 1
                pages(i).Dispose()
            Next
        End Sub

        ''' <summary>The page's pixels, for the viewer and print document of WinControls.</summary>
        Public ReadOnly Property Bitmap As Bitmap
            Get
                Return m_bitmap
            End Get
        End Property

        ''' <summary>Replaces the pixels (the result of an image command); the old ones are disposed.</summary>
        Friend Sub ReplaceBitmap(ByVal newBitmap As Bitmap)
            If newBitmap Is m_bitmap Then Return
            Dim old As Bitmap = m_bitmap
            m_bitmap = newBitmap
            If old IsNot Nothing Then old.Dispose()
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return m_bitmap.Width
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return m_bitmap.Height
            End Get
        End Property

        Public ReadOnly Property Size As Size
            Get
                Return New Size(m_bitmap.Width, m_bitmap.Height)
            End Get
        End Property

        Public ReadOnly Property PixelFormat As System.Drawing.Imaging.PixelFormat
            Get
                Return m_bitmap.PixelFormat
            End Get
        End Property

        Public Property Resolution As Dpi
            Get
                Return New Dpi(m_bitmap.HorizontalResolution, m_bitmap.VerticalResolution, ResolutionUnit.DotsPerInch)
            End Get
            Set(ByVal value As Dpi)
                Dim x As Single = value.ToDotsPerInch(value.X)
                Dim y As Single = value.ToDotsPerInch(value.Y)
                If x <= 0 Then x = 96
                If y <= 0 Then y = 96
                m_bitmap.SetResolution(x, y)
            End Set
        End Property

        ''' <summary>A copy of the pixels as a Bitmap of its own.</summary>
        Public Function ToBitmap() As Bitmap
            Dim copy As Bitmap = m_bitmap.Clone(New Rectangle(0, 0, m_bitmap.Width, m_bitmap.Height), m_bitmap.PixelFormat)
            copy.SetResolution(m_bitmap.HorizontalResolution, m_bitmap.VerticalResolution)
            Return copy
        End Function

        Public Function Clone() As AtalaImage
            Return New AtalaImage(ToBitmap())
        End Function

        ''' <summary>Writes this page to a file with the encoder (a TiffEncoder writes a TIFF).</summary>
        Public Sub Save(ByVal fileName As String, ByVal encoder As ImageEncoder, ByVal progress As Object)
            ImageEncoder.SavePages(New List(Of Bitmap) From {m_bitmap}, fileName, encoder)
        End Sub

        Public Sub Save(ByVal fileName As String, ByVal encoder As ImageEncoder)
            Save(fileName, encoder, Nothing)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_bitmap IsNot Nothing Then
                m_bitmap.Dispose()
                m_bitmap = Nothing
            End If
        End Sub
    End Class

    ''' <summary>The pages of a workspace or viewer.</summary>
    Public Class ImageCollection
        Inherits System.Collections.ObjectModel.Collection(Of AtalaImage)

        ''' <summary>
        ''' Replaces the collection's images by every page of the file: a PDF rendered at the
        ''' Resolution (and with the Password) of the last PdfDecoder registered in
        ''' RegisteredDecoders.Decoders, an image file frame by frame. Workspace.Open and
        ''' WorkspaceViewer.Open both load through this method.
        ''' </summary>
        Public Sub Open(ByVal fileName As String)
            Dim pages As List(Of AtalaImage) = LoadFile(fileName)
            DisposeAll()
            For Each p As AtalaImage In pages
                Add(p)
            Next
        End Sub

        ''' <summary>Every page of the file, loaded as Open loads it.</summary>
        Public Shared Function LoadFile(ByVal fileName As String) As List(Of AtalaImage)
            Dim dpi As Integer = Codec.Pdf.PdfDecoder.DefaultResolution
            Dim password As String = Nothing
            Dim dec As Codec.Pdf.PdfDecoder = RegisteredDecoders.Decoders.LastPdfDecoder()
            If dec IsNot Nothing Then
                dpi = dec.Resolution
                password = dec.Password
            End If
            Dim result As New List(Of AtalaImage)
            For Each bmp As Bitmap In StubSupport.StubPages.LoadPages(fileName, dpi, password)
                result.Add(New AtalaImage(bmp))
            Next
            Return result
        End Function

        ''' <summary>Disposes and removes every image.</summary>
        Public Sub DisposeAll()
            For Each img As AtalaImage In Me
                If img IsNot Nothing Then img.Dispose()
            Next
            Clear()
        End Sub
    End Class

    ''' <summary>A set of pages with a current one that image commands act on.</summary>
    Public Class Workspace
        Implements IDisposable

        Private ReadOnly m_images As New ImageCollection()
        Private m_current As Integer = -1

        Public Sub New()
        End Sub

        Public ReadOnly Property Images As ImageCollection
            Get
                Return m_images
            End Get
        End Property

        ''' <summary>
        ''' The current image. Setting an image of the collection makes it current; another image
        ''' replaces the current one (or is added to an empty workspace).
        ''' </summary>
        Public Property Image As AtalaImage
            Get
                If m_images.Count = 0 Then Return Nothing
                If m_current < 0 OrElse m_current >= m_images.Count Then m_current = 0
                Return m_images(m_current)
            End Get
            Set(ByVal value As AtalaImage)
                If value Is Nothing Then Return
                Dim idx As Integer = m_images.IndexOf(value)
                If idx >= 0 Then
                    m_current = idx
                ElseIf m_images.Count = 0 OrElse m_current < 0 OrElse m_current >= m_images.Count Then
                    m_images.Add(value)
                    m_current = m_images.Count - 1
                Else
                    m_images(m_current) = value
                End If
            End Set
        End Property

        ''' <summary>Loads every page of the file (see ImageCollection.Open); the first is current.</summary>
        Public Sub Open(ByVal fileName As String)
            m_images.Open(fileName)
            m_current = If(m_images.Count > 0, 0, -1)
        End Sub

        ''' <summary>Applies the command to the current image, whose pixels become the result.</summary>
        Public Function ApplyCommand(ByVal command As ImageCommand) As AtalaImage
            If command Is Nothing Then Throw New ArgumentNullException("command")
            Dim img As AtalaImage = Me.Image
            If img Is Nothing Then Throw New InvalidOperationException("The workspace has no image to apply the command to.")
            Dim result As Bitmap = command.Apply(img.Bitmap)
            If result IsNot img.Bitmap Then
                result.SetResolution(img.Bitmap.HorizontalResolution, img.Bitmap.VerticalResolution)
                img.ReplaceBitmap(result)
            End If
            Return img
        End Function

        ''' <summary>Writes all pages as one file (a TiffEncoder writes one multi-page TIFF).</summary>
        Public Sub Save(ByVal fileName As String, ByVal encoder As ImageEncoder)
            If m_images.Count = 0 Then Throw New InvalidOperationException("The workspace has no image to save.")
            Dim bitmaps As New List(Of Bitmap)
            For Each img As AtalaImage In m_images
                bitmaps.Add(img.Bitmap)
            Next
            ImageEncoder.SavePages(bitmaps, fileName, encoder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_images.DisposeAll()
            m_current = -1
        End Sub
    End Class

End Namespace
