Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports StubSupport

Namespace Atalasoft.Imaging.WinControls

    ''' <summary>
    ''' How ImagePrintDocument sizes each image on its sheet. A page image is drawn at its own
    ''' resolution (physical size = pixels / dpi) unless it is scaled:
    ''' None: actual size (frmPrintIMAGE's "actual size"; ReduceToFit 0 "none");
    ''' Fit: scaled up or down, keeping its proportions, to fit the area (frmPrintIMAGE's "fit to page");
    ''' Autofit: actual size, reduced to fit only when larger than the area (ReduceToFit 1 "reduce");
    ''' Center: scaled to fit as Fit does and always centred (ReduceToFit 2 "scale").
    ''' The area is the whole sheet, or the sheet less its margins when OriginAtMargins is set;
    ''' Center (the property) centres the image in it, otherwise it sits at the area's top left.
    ''' </summary>
    Public Enum PrintScaleMode
        None = 0
        Fit = 1
        Autofit = 2
        Center = 3
    End Enum

    ''' <summary>
    ''' A PrintDocument that prints images one a sheet, in order. PrintDocument itself raises
    ''' QueryPageSettings before each sheet (so a handler can set its orientation) and EndPrint at
    ''' the end. With PrinterSettings.PrintRange SomePages only FromPage..ToPage (1-based) print.
    ''' </summary>
    Public Class ImagePrintDocument
        Inherits PrintDocument

        Private m_images As ImageCollection
        Private ReadOnly m_printer As New PageImagePrinter()

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal images As ImageCollection)
            MyBase.New()
            m_images = images
        End Sub

        ''' <summary>The images to print (the collection itself: later changes to it are printed).</summary>
        Public Sub SetImagesFromImageCollection(ByVal images As ImageCollection)
            m_images = images
        End Sub

        Public Property ScaleMode As PrintScaleMode = PrintScaleMode.Fit

        ''' <summary>Centres each image in its area.</summary>
        Public Property Center As Boolean

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            Dim pages As New List(Of Bitmap)
            If m_images IsNot Nothing Then
                Dim first As Integer = 1, last As Integer = m_images.Count
                If PrinterSettings IsNot Nothing AndAlso PrinterSettings.PrintRange = PrintRange.SomePages Then
                    first = Math.Max(first, PrinterSettings.FromPage)
                    If PrinterSettings.ToPage > 0 Then last = Math.Min(last, PrinterSettings.ToPage)
                End If
                For i As Integer = first To last
                    pages.Add(m_images(i - 1).Bitmap)
                Next
            End If
            Dim layout As New PageLayout()
            Select Case ScaleMode
                Case PrintScaleMode.Fit, PrintScaleMode.Center
                    layout.Scaling = PageScaling.FitToArea
                Case PrintScaleMode.Autofit
                    layout.Scaling = PageScaling.ReduceToFit
                Case Else
                    layout.Scaling = PageScaling.ActualSize
            End Select
            Dim centred As Boolean = Center OrElse ScaleMode = PrintScaleMode.Center
            layout.Horizontal = If(centred, PagePlacement.Center, PagePlacement.Near)
            layout.Vertical = layout.Horizontal
            layout.WithinMargins = OriginAtMargins
            m_printer.Pages = pages
            m_printer.Layout = layout
            m_printer.Begin()
            MyBase.OnBeginPrint(e)
            If pages.Count = 0 Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            m_printer.PrintPage(Me, e)
        End Sub
    End Class

    ''' <summary>The magnifying glass of the viewer (its look only).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class Magnifier
        Public Property BackColor As Color = Color.White
        Public Property BorderColor As Color = Color.Black
        Public Property Size As Size = New Size(100, 100)
    End Class

    ''' <summary>
    ''' A control that shows the images of a file. Open loads a file as Workspace.Open does (a PDF
    ''' through the registered PdfDecoder's Resolution and Password, an image frame by frame);
    ''' the control paints the first image fitted to itself.
    ''' </summary>
    Public Class WorkspaceViewer
        Inherits System.Windows.Forms.Control

        Private ReadOnly m_images As New ImageCollection()
        Private ReadOnly m_magnifier As New Magnifier()

        Public Sub New()
            MyBase.New()
            SetStyle(System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer Or System.Windows.Forms.ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property Images As ImageCollection
            Get
                Return m_images
            End Get
        End Property

        Public Sub Open(ByVal fileName As String)
            m_images.Open(fileName)
            Invalidate()
        End Sub

        ''' <summary>Colour profiles and selection: kept, not used (no colour management here).</summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property DisplayProfile As Object
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OutputProfile As Object
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Selection As Object

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Magnifier As Magnifier
            Get
                Return m_magnifier
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.Clear(BackColor)
            If m_images.Count = 0 OrElse m_images(0) Is Nothing OrElse m_images(0).Bitmap Is Nothing Then Return
            Dim bmp As Bitmap = m_images(0).Bitmap
            Dim scale As Single = Math.Min(CSng(ClientSize.Width) / bmp.Width, CSng(ClientSize.Height) / bmp.Height)
            If scale <= 0 Then Return
            Dim w As Single = bmp.Width * scale, h As Single = bmp.Height * scale
            e.Graphics.DrawImage(bmp, (ClientSize.Width - w) / 2.0F, (ClientSize.Height - h) / 2.0F, w, h)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_images.DisposeAll()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
