Imports System.Drawing
Imports System.Drawing.Printing
Imports StubSupport

' Stand-in for Atalasoft DotImage's WinForms parts: the viewer holds the images of a file (loaded
' as Workspace loads them); ImagePrintDocument prints them through StubPrinting.
Namespace Atalasoft.Imaging.WinControls

    ''' <summary>
    ''' None: actual size; Fit: scaled to fit the area; Autofit: shrunk to fit only when larger;
    ''' Center: as Fit, and always centred.
    ''' </summary>
    Public Enum PrintScaleMode
        None = 0
        Fit = 1
        Autofit = 2
        Center = 3
    End Enum

    ''' <summary>
    ''' Prints images one a sheet, in order; with PrinterSettings.PrintRange SomePages only FromPage
    ''' to ToPage (1-based). The area is the sheet, or the sheet less its margins with OriginAtMargins.
    ''' </summary>
    Public Class ImagePrintDocument
        Inherits PrintDocument

        Private m_images As ImageCollection
        Private ReadOnly m_printer As New PageImagePrinter()

        Public Sub New(ByVal images As ImageCollection)
            m_images = images
            m_printer.Attach(Me)
        End Sub

        Public Sub SetImagesFromImageCollection(ByVal images As ImageCollection)
            m_images = images
        End Sub

        Public Property ScaleMode As PrintScaleMode

        ''' <summary>Centres each image in its area.</summary>
        Public Property Center As Boolean

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            Dim first As Integer = 1, last As Integer = m_images.Count
            If PrinterSettings.PrintRange = PrintRange.SomePages Then
                first = Math.Max(first, PrinterSettings.FromPage)
                If PrinterSettings.ToPage > 0 Then last = Math.Min(last, PrinterSettings.ToPage)
            End If
            m_printer.Pages = m_images.Skip(first - 1).Take(last - first + 1).Select(Function(img) img.Bitmap).ToList()
            Dim layout As PageLayout = m_printer.Layout
            Select Case ScaleMode
                Case PrintScaleMode.Fit, PrintScaleMode.Center
                    layout.Scaling = PageScaling.FitToArea
                Case PrintScaleMode.Autofit
                    layout.Scaling = PageScaling.ReduceToFit
                Case Else
                    layout.Scaling = PageScaling.ActualSize
            End Select
            layout.Horizontal = If(Center OrElse ScaleMode = PrintScaleMode.Center, PagePlacement.Center, PagePlacement.Near)
            layout.Vertical = layout.Horizontal
            layout.WithinMargins = OriginAtMargins
            MyBase.OnBeginPrint(e)
            If m_printer.Pages.Count = 0 Then e.Cancel = True
        End Sub
    End Class

    Public Class Magnifier
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property Size As Size
    End Class

    ''' <summary>A control that holds the images of a file (it shows none).</summary>
    Public Class WorkspaceViewer
        Inherits System.Windows.Forms.Control

        Public ReadOnly Property Images As New ImageCollection()
        Public ReadOnly Property Magnifier As New Magnifier()
        Public Property DisplayProfile As Object
        Public Property OutputProfile As Object
        Public Property Selection As Object

        Public Sub Open(ByVal fileName As String)
            Images.Open(fileName)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Images.DisposeAll()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
