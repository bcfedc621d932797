Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

' Stand-in for Atalasoft DotImage's image commands: resampling through System.Drawing, Gaussian
' blur and unsharp mask computed here on 24 bpp pixels.
Namespace Atalasoft.Imaging.ImageProcessing

    ''' <summary>A command that Workspace.ApplyCommand runs on the current image.</summary>
    Public MustInherit Class ImageCommand
        ''' <summary>A new 24 bpp Bitmap, the result.</summary>
        Friend MustOverride Function Apply(ByVal source As Bitmap) As Bitmap
    End Class

    Public Enum ResampleMethod
        BiLinear
    End Enum

    ''' <summary>Resizes the image (bilinearly) to a new width, keeping its aspect ratio.</summary>
    Public Class ResampleColormappedToRgbCommand
        Inherits ImageCommand

        Private ReadOnly m_width As Integer

        ''' <summary>
        ''' The method argument is ignored in this stub, which always resamples with high-quality
        ''' bilinear interpolation, whereas DotImage resamples with the ResampleMethod it is given.
        ''' </summary>
        Public Sub New(ByVal newWidth As Integer, ByVal method As ResampleMethod)
            m_width = newWidth
        End Sub

        Public Property ApplyToAnyPixelFormat As Boolean

        Friend Overrides Function Apply(ByVal source As Bitmap) As Bitmap
            Dim h As Integer = Math.Max(1, CInt(Math.Round(CDbl(source.Height) * m_width / source.Width)))
            Dim result As New Bitmap(m_width, h, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(result), attrs As New ImageAttributes()
                g.Clear(Color.White)
                g.InterpolationMode = InterpolationMode.HighQualityBilinear
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                attrs.SetWrapMode(WrapMode.TileFlipXY)
                g.DrawImage(source, New Rectangle(0, 0, m_width, h), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, attrs)
            End Using
            Return result
        End Function
    End Class

    ''' <summary>Separable Gaussian blur over 24 bpp pixels (BGR rows, stride width*3).</summary>
    Friend Module Convolution

        Friend Function ReadPixels(ByVal bmp As Bitmap) As Byte()
            Dim w As Integer = bmp.Width, h As Integer = bmp.Height
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim pixels(w * 3 * h - 1) As Byte
            For y As Integer = 0 To h - 1
                Marshal.Copy(IntPtr.Add(data.Scan0, y * data.Stride), pixels, y * w * 3, w * 3)
            Next
            bmp.UnlockBits(data)
            Return pixels
        End Function

        Friend Function WritePixels(ByVal pixels As Byte(), ByVal w As Integer, ByVal h As Integer) As Bitmap
            Dim bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            For y As Integer = 0 To h - 1
                Marshal.Copy(pixels, y * w * 3, IntPtr.Add(data.Scan0, y * data.Stride), w * 3)
            Next
            bmp.UnlockBits(data)
            Return bmp
        End Function

        ''' <summary>The blurred pixels: kernel half-width ceil(radius), sigma radius/2, edges clamped.</summary>
        Friend Function Blur(ByVal pixels As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal radius As Double) As Byte()
            Dim half As Integer = Math.Max(1, CInt(Math.Ceiling(radius)))
            Dim sigma As Double = Math.Max(0.5, radius / 2.0)
            Dim k(2 * half) As Single
            Dim sum As Double = 0
            For i As Integer = -half To half
                sum += Math.Exp(-(i * i) / (2 * sigma * sigma))
            Next
            For i As Integer = -half To half
                k(i + half) = CSng(CSng(Math.Exp(-(i * i) / (2 * sigma * sigma))) / sum)
            Next
            Dim rowLen As Integer = w * 3
            Dim tmp(pixels.Length - 1) As Single
            ' Horizontal pass.
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    For c As Integer = 0 To 2
                        Dim acc As Single = 0
                        For i As Integer = -half To half
                            acc += k(i + half) * pixels(y * rowLen + Math.Min(w - 1, Math.Max(0, x + i)) * 3 + c)
                        Next
                        tmp(y * rowLen + x * 3 + c) = acc
                    Next
                Next
            Next
            ' Vertical pass.
            Dim result(pixels.Length - 1) As Byte
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To rowLen - 1
                    Dim acc As Single = 0
                    For i As Integer = -half To half
                        acc += k(i + half) * tmp(Math.Min(h - 1, Math.Max(0, y + i)) * rowLen + x)
                    Next
                    result(y * rowLen + x) = ClampByte(acc)
                Next
            Next
            Return result
        End Function

        Friend Function ClampByte(ByVal v As Double) As Byte
            Return CByte(Math.Round(Math.Min(255, Math.Max(0, v))))
        End Function
    End Module

End Namespace

Namespace Atalasoft.Imaging.ImageProcessing.Filters

    Public Class BlurGaussianCommand
        Inherits ImageCommand

        Private ReadOnly m_radius As Double

        Public Sub New(ByVal radius As Double)
            m_radius = radius
        End Sub

        Friend Overrides Function Apply(ByVal source As Bitmap) As Bitmap
            Return Convolution.WritePixels(Convolution.Blur(Convolution.ReadPixels(source), source.Width, source.Height, m_radius), source.Width, source.Height)
        End Function
    End Class

    ''' <summary>Unsharp mask: a pixel moves Amount times its difference from the blurred one away from it, where that exceeds Threshold.</summary>
    Public Class UnsharpMaskCommand
        Inherits ImageCommand

        Private ReadOnly m_threshold As Integer, m_radius As Double, m_amount As Double

        Public Sub New(ByVal threshold As Integer, ByVal radius As Double, ByVal amount As Double)
            m_threshold = threshold
            m_radius = radius
            m_amount = amount
        End Sub

        Friend Overrides Function Apply(ByVal source As Bitmap) As Bitmap
            Dim pixels As Byte() = Convolution.ReadPixels(source)
            Dim blurred As Byte() = Convolution.Blur(pixels, source.Width, source.Height, m_radius)
            For i As Integer = 0 To pixels.Length - 1
                Dim diff As Integer = CInt(pixels(i)) - CInt(blurred(i))
                If Math.Abs(diff) > m_threshold Then pixels(i) = Convolution.ClampByte(pixels(i) + m_amount * diff)
            Next
            Return Convolution.WritePixels(pixels, source.Width, source.Height)
        End Function
    End Class

End Namespace
