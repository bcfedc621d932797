Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Atalasoft.Imaging.ImageProcessing

    ''' <summary>Base of the commands Workspace.ApplyCommand runs on the current image.</summary>
    Public MustInherit Class ImageCommand
        Private m_applyToAny As Boolean

        Public Property ApplyToAnyPixelFormat As Boolean
            Get
                Return m_applyToAny
            End Get
            Set(ByVal value As Boolean)
                m_applyToAny = value
            End Set
        End Property

        ''' <summary>Returns the result (a new Bitmap, or the source changed in place).</summary>
        Friend MustOverride Function Apply(ByVal source As Bitmap) As Bitmap
    End Class

    Public Enum ResampleMethod
        [Default] = 0
        NearestNeighbor = 1
        BiLinear = 2
        BiCubic = 3
        AreaAverage = 4
    End Enum

    ''' <summary>Resizes the image to a new width (or size), keeping its aspect ratio for a width.</summary>
    Public Class ResampleColormappedToRgbCommand
        Inherits ImageCommand

        Private m_newSize As Size
        Private m_keepAspect As Boolean
        Private m_method As ResampleMethod

        Public Sub New(ByVal newWidth As Integer, ByVal method As ResampleMethod)
            If newWidth <= 0 Then Throw New ArgumentOutOfRangeException("newWidth")
            m_newSize = New Size(newWidth, 0)
            m_keepAspect = True
            m_method = method
        End Sub

        Public Sub New(ByVal newSize As Size, ByVal method As ResampleMethod)
            If newSize.Width <= 0 OrElse newSize.Height <= 0 Then Throw New ArgumentOutOfRangeException("newSize")
            m_newSize = newSize
            m_keepAspect = False
            m_method = method
        End Sub

        Public Property Method As ResampleMethod
            Get
                Return m_method
            End Get
            Set(ByVal value As ResampleMethod)
                m_method = value
            End Set
        End Property

        Friend Overrides Function Apply(ByVal source As Bitmap) As Bitmap
            Dim w As Integer = m_newSize.Width
            Dim h As Integer = m_newSize.Height
            If m_keepAspect Then
                h = Math.Max(1, CInt(Math.Round(CDbl(source.Height) * w / source.Width)))
            End If
            Dim result As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(result)
                g.Clear(Color.White)
                Select Case m_method
                    Case ResampleMethod.NearestNeighbor
                        g.InterpolationMode = InterpolationMode.NearestNeighbor
                    Case ResampleMethod.BiCubic
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    Case Else
                        g.InterpolationMode = InterpolationMode.HighQualityBilinear
                End Select
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                Using attrs As New ImageAttributes()
                    attrs.SetWrapMode(WrapMode.TileFlipXY)
                    g.DrawImage(source, New Rectangle(0, 0, w, h), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, attrs)
                End Using
            End Using
            Return result
        End Function
    End Class

    ''' <summary>Separable Gaussian convolution over 24 bpp pixels.</summary>
    Friend Module Convolution

        ''' <summary>The pixels of a bitmap as 24 bpp BGR rows (stride width*3).</summary>
        Friend Function ReadPixels(ByVal bmp As Bitmap) As Byte()
            Dim src As Bitmap = bmp
            If bmp.PixelFormat <> PixelFormat.Format24bppRgb Then src = StubSupport.StubPages.CopyTo24Bpp(bmp)
            Dim w As Integer = src.Width, h As Integer = src.Height
            Dim data As BitmapData = src.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim pixels(w * 3 * h - 1) As Byte
            Try
                For y As Integer = 0 To h - 1
                    Marshal.Copy(IntPtr.Add(data.Scan0, y * data.Stride), pixels, y * w * 3, w * 3)
                Next
            Finally
                src.UnlockBits(data)
                If src IsNot bmp Then src.Dispose()
            End Try
            Return pixels
        End Function

        Friend Function WritePixels(ByVal pixels As Byte(), ByVal w As Integer, ByVal h As Integer) As Bitmap
            Dim bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            Try
                For y As Integer = 0 To h - 1
                    Marshal.Copy(pixels, y * w * 3, IntPtr.Add(data.Scan0, y * data.Stride), w * 3)
                Next
            Finally
                bmp.UnlockBits(data)
            End Try
            Return bmp
        End Function

        ''' <summary>Gaussian weights for a radius: half-width ceil(radius), sigma radius/2.</summary>
        Private Function Kernel(ByVal radius As Double) As Single()
            Dim half As Integer = Math.Max(1, CInt(Math.Ceiling(radius)))
            Dim sigma As Double = Math.Max(0.5, radius / 2.0)
            Dim k(2 * half) As Single
            Dim sum As Double = 0
            For i As Integer = -half To half
                Dim v As Double = Math.Exp(-(i * i) / (2 * sigma * sigma))
                k(i + half) = CSng(v)
                sum += v
            Next
            For i As Integer = 0 To k.Length - 1
                k(i) = CSng(k(i) / sum)
            Next
            Return k
        End Function

        ''' <summary>The blurred pixels (same layout), edges clamped.</summary>
        Friend Function Blur(ByVal pixels As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal radius As Double) As Byte()
            Dim k As Single() = Kernel(radius)
            Dim half As Integer = k.Length \ 2
            Dim rowLen As Integer = w * 3
            Dim tmp(pixels.Length - 1) As Single
            ' Horizontal pass.
            For y As Integer = 0 To h - 1
                Dim rowStart As Integer = y * rowLen
                For x As Integer = 0 To w - 1
                    Dim b As Single = 0, g As Single = 0, r As Single = 0
                    For i As Integer = -half To half
                        Dim xx As Integer = x + i
                        If xx < 0 Then xx = 0 Else If xx >= w Then xx = w - 1
                        Dim p As Integer = rowStart + xx * 3
                        Dim kv As Single = k(i + half)
                        b += kv * pixels(p)
                        g += kv * pixels(p + 1)
                        r += kv * pixels(p + 2)
                    Next
                    Dim o As Integer = rowStart + x * 3
                    tmp(o) = b
                    tmp(o + 1) = g
                    tmp(o + 2) = r
                Next
            Next
            ' Vertical pass.
            Dim result(pixels.Length - 1) As Byte
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To rowLen - 1
                    Dim acc As Single = 0
                    For i As Integer = -half To half
                        Dim yy As Integer = y + i
                        If yy < 0 Then yy = 0 Else If yy >= h Then yy = h - 1
                        acc += k(i + half) * tmp(yy * rowLen + x)
                    Next
                    result(y * rowLen + x) = ClampByte(acc)
                Next
            Next
            Return result
        End Function

        Friend Function ClampByte(ByVal v As Double) As Byte
            If v <= 0 Then Return 0
            If v >= 255 Then Return 255
            Return CByte(Math.Round(v))
        End Function
    End Module

End Namespace

Namespace Atalasoft.Imaging.ImageProcessing.Filters

    ''' <summary>Gaussian blur of the given radius (pixels).</summary>
    Public Class BlurGaussianCommand
        Inherits ImageCommand

        Private m_radius As Double

        Public Sub New()
            Me.New(1.0)
        End Sub

        Public Sub New(ByVal radius As Double)
            If radius <= 0 Then Throw New ArgumentOutOfRangeException("radius")
            m_radius = radius
        End Sub

        Public Property Radius As Double
            Get
                Return m_radius
            End Get
            Set(ByVal value As Double)
                m_radius = value
            End Set
        End Property

        Friend Overrides Function Apply(ByVal source As Bitmap) As Bitmap
            Dim w As Integer = source.Width, h As Integer = source.Height
            Dim pixels As Byte() = Convolution.ReadPixels(source)
            Return Convolution.WritePixels(Convolution.Blur(pixels, w, h, m_radius), w, h)
        End Function
    End Class

    ''' <summary>
    ''' Unsharp mask: each pixel moves away from its Gaussian-blurred value by Amount times the
    ''' difference, where that difference exceeds Threshold. Arguments as the caller gives them:
    ''' (threshold, radius, amount).
    ''' </summary>
    Public Class UnsharpMaskCommand
        Inherits ImageCommand

        Private m_threshold As Integer
        Private m_radius As Double
        Private m_amount As Double

        Public Sub New()
            Me.New(0, 1.0, 1.0)
        End Sub

        Public Sub New(ByVal threshold As Integer, ByVal radius As Double, ByVal amount As Double)
            If radius <= 0 Then Throw New ArgumentOutOfRangeException("radius")
            m_threshold = Math.Max(0, threshold)
            m_radius = radius
            m_amount = amount
        End Sub

        Public Property Threshold As Integer
            Get
                Return m_threshold
            End Get
            Set(ByVal value As Integer)
                m_threshold = value
            End Set
        End Property

        Public Property Radius As Double
            Get
                Return m_radius
            End Get
            Set(ByVal value As Double)
                m_radius = value
            End Set
        End Property

        Public Property Amount As Double
            Get
                Return m_amount
            End Get
            Set(ByVal value As Double)
                m_amount = value
            End Set
        End Property

        Friend Overrides Function Apply(ByVal source As Bitmap) As Bitmap
            Dim w As Integer = source.Width, h As Integer = source.Height
            Dim pixels As Byte() = Convolution.ReadPixels(source)
            Dim blurred As Byte() = Convolution.Blur(pixels, w, h, m_radius)
            Dim result(pixels.Length - 1) As Byte
            For i As Integer = 0 To pixels.Length - 1
                Dim diff As Integer = CInt(pixels(i)) - CInt(blurred(i))
                If Math.Abs(diff) > m_threshold Then
                    result(i) = Convolution.ClampByte(pixels(i) + m_amount * diff)
                Else
                    result(i) = pixels(i)
                End If
            Next
            Return Convolution.WritePixels(result, w, h)
        End Function
    End Class

End Namespace
