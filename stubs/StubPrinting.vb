Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace StubSupport

    ''' <summary>How a page image is sized on the sheet.</summary>
    Friend Enum PageScaling
        ''' <summary>At its own resolution: physical size = pixels / dpi.</summary>
        ActualSize = 0
        ''' <summary>At its own size, shrunk (keeping its proportions) only when it is larger than the area.</summary>
        ReduceToFit = 1
        ''' <summary>Scaled up or down, keeping its proportions, to the largest size that fits the area.</summary>
        FitToArea = 2
    End Enum

    ''' <summary>Where a page image sits in the area, on one axis.</summary>
    Friend Enum PagePlacement
        Near = 0
        Center = 1
        Far = 2
    End Enum

    ''' <summary>How the page images of one job are laid on the sheets.</summary>
    Friend Class PageLayout
        Public Scaling As PageScaling = PageScaling.ActualSize
        Public Horizontal As PagePlacement = PagePlacement.Near
        Public Vertical As PagePlacement = PagePlacement.Near
        ''' <summary>The area is the sheet less its margins; otherwise the whole sheet.</summary>
        Public WithinMargins As Boolean
        ''' <summary>
        ''' Positions are measured from the sheet's physical corner (the printer's hard margins are
        ''' taken off the drawing origin); otherwise from the printable area's corner, where the
        ''' Graphics origin is.
        ''' </summary>
        Public OffsetHardMargins As Boolean = True
        ''' <summary>Each sheet's orientation follows its page image's shape (wider than tall: landscape).</summary>
        Public AutoRotate As Boolean
    End Class

    ''' <summary>
    ''' The one place that prints page images: it lays each page image on a printed sheet
    ''' (DrawPage) and walks a list of page images through a PrintDocument, one a sheet
    ''' (PageImagePrinter). Atalasoft's ImagePrintDocument, Gnostice's PDFPrinter and
    ''' DocumentPrinter all print through it.
    ''' </summary>
    Friend Module StubPrinting

        ''' <summary>The sheet of these page settings, in hundredths of an inch, landscape applied.</summary>
        Friend Function SheetBounds(ByVal settings As PageSettings) As Rectangle
            Dim paper As PaperSize = settings.PaperSize
            If settings.Landscape Then Return New Rectangle(0, 0, paper.Height, paper.Width)
            Return New Rectangle(0, 0, paper.Width, paper.Height)
        End Function

        ''' <summary>The sheet less the margins of these page settings (hundredths of an inch).</summary>
        Friend Function MarginArea(ByVal settings As PageSettings) As Rectangle
            Dim sheet As Rectangle = SheetBounds(settings)
            Dim m As Margins = settings.Margins
            Return New Rectangle(m.Left, m.Top, Math.Max(1, sheet.Width - m.Left - m.Right), Math.Max(1, sheet.Height - m.Top - m.Bottom))
        End Function

        ''' <summary>A page image's physical size in hundredths of an inch (pixels / dpi).</summary>
        Friend Function PhysicalSize(ByVal page As Bitmap) As SizeF
            Dim dpiX As Single = If(page.HorizontalResolution > 0, page.HorizontalResolution, 96)
            Dim dpiY As Single = If(page.VerticalResolution > 0, page.VerticalResolution, 96)
            Return New SizeF(page.Width / dpiX * 100.0F, page.Height / dpiY * 100.0F)
        End Function

        ''' <summary>
        ''' Where the page image goes on the sheet (hundredths of an inch, from the sheet's corner):
        ''' sized by the layout's scaling within the area and placed there by its placements.
        ''' </summary>
        Friend Function PlacePage(ByVal page As Bitmap, ByVal area As RectangleF, ByVal layout As PageLayout) As RectangleF
            Dim natural As SizeF = PhysicalSize(page)
            Dim fit As Single = Math.Min(area.Width / natural.Width, area.Height / natural.Height)
            Dim scale As Single = 1.0F
            Select Case layout.Scaling
                Case PageScaling.FitToArea
                    scale = fit
                Case PageScaling.ReduceToFit
                    scale = Math.Min(1.0F, fit)
            End Select
            Dim w As Single = natural.Width * scale
            Dim h As Single = natural.Height * scale
            Return New RectangleF(Place(area.X, area.Width, w, layout.Horizontal), Place(area.Y, area.Height, h, layout.Vertical), w, h)
        End Function

        Private Function Place(ByVal start As Single, ByVal room As Single, ByVal size As Single, ByVal where As PagePlacement) As Single
            Select Case where
                Case PagePlacement.Center
                    Return start + (room - size) / 2.0F
                Case PagePlacement.Far
                    Return start + room - size
                Case Else
                    Return start
            End Select
        End Function

        ''' <summary>
        ''' Draws one page image on the sheet being printed (e.PageSettings, landscape applied),
        ''' within the whole sheet or its margins, scaled and placed by the layout.
        ''' </summary>
        Friend Sub DrawPage(ByVal doc As PrintDocument, ByVal page As Bitmap, ByVal e As PrintPageEventArgs, ByVal layout As PageLayout)
            Dim settings As PageSettings = e.PageSettings
            Dim area As RectangleF = If(layout.WithinMargins, MarginArea(settings), SheetBounds(settings))
            Dim target As RectangleF = PlacePage(page, area, layout)
            Dim g As Graphics = e.Graphics
            ' The Graphics origin is the printable area's corner (the sheet's corner less the hard
            ' margins); .NET moves it to the margins itself when OriginAtMargins is set.
            Dim originX As Single = 0, originY As Single = 0
            Dim world As Drawing2D.Matrix = g.Transform
            If doc IsNot Nothing AndAlso doc.OriginAtMargins AndAlso (world.OffsetX <> 0 OrElse world.OffsetY <> 0) Then
                originX = settings.Margins.Left
                originY = settings.Margins.Top
            ElseIf layout.OffsetHardMargins Then
                originX = settings.HardMarginX
                originY = settings.HardMarginY
            End If
            world.Dispose()
            target.Offset(-originX, -originY)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(page, target)
        End Sub

#Region "Mono's printing to CUPS"
        ' Mono (6.8) prints to CUPS through a cairo PostScript surface that has the first sheet's
        ' size for the whole job, and it loses the job title (its DOCINFO is a structure changed on
        ' a copy). Both are put right here for the sheet about to be drawn: the surface takes
        ' this sheet's size and orientation, and the job takes the document's name. Elsewhere
        ' (.NET on Windows, or if anything does not match what is expected) nothing is done.

        <DllImport("libcairo.so.2")>
        Private Function cairo_get_target(ByVal cr As IntPtr) As IntPtr
        End Function
        <DllImport("libcairo.so.2")>
        Private Function cairo_surface_get_type(ByVal surface As IntPtr) As Integer
        End Function
        <DllImport("libcairo.so.2")>
        Private Sub cairo_ps_surface_set_size(ByVal surface As IntPtr, ByVal width As Double, ByVal height As Double)
        End Sub
        Private Const CAIRO_SURFACE_TYPE_PS As Integer = 2

        Private ReadOnly IsMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

        Friend Sub PrepareSheet(ByVal doc As PrintDocument, ByVal e As PrintPageEventArgs)
            If Not IsMono OrElse e.Graphics Is Nothing Then Return
            Try
                Dim drawing As Assembly = GetType(Graphics).Assembly
                Dim unix As Type = drawing.GetType("System.Drawing.Printing.PrintingServicesUnix")
                Dim docInfoType As Type = drawing.GetType("System.Drawing.Printing.PrintingServicesUnix+DOCINFO")
                Dim all As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
                If unix IsNot Nothing AndAlso docInfoType IsNot Nothing AndAlso doc IsNot Nothing Then
                    Dim docs As Hashtable = TryCast(unix.GetField("doc_info", all)?.GetValue(Nothing), Hashtable)
                    Dim titleField As FieldInfo = docInfoType.GetField("title", all)
                    If docs IsNot Nothing AndAlso titleField IsNot Nothing Then
                        ' VB copies a boxed structure held as Object when it passes it on: it is
                        ' held as ValueType (not copied), changed, and stored back under its key.
                        For Each key As Object In New ArrayList(docs.Keys)
                            Dim info As ValueType = DirectCast(docs(key), ValueType)
                            titleField.SetValue(info, doc.DocumentName)
                            docs(key) = info
                        Next
                    End If
                End If
                Dim nativeField As FieldInfo = GetType(Graphics).GetField("nativeObject", all)
                If nativeField Is Nothing Then Return
                Dim graphicsHandle As IntPtr = CType(nativeField.GetValue(e.Graphics), IntPtr)
                If graphicsHandle = IntPtr.Zero Then Return
                ' libgdiplus's GpGraphics starts with its backend (an int) and then its cairo_t.
                Dim cairoContext As IntPtr = Marshal.ReadIntPtr(graphicsHandle, IntPtr.Size)
                If cairoContext = IntPtr.Zero Then Return
                Dim surface As IntPtr = cairo_get_target(cairoContext)
                If surface = IntPtr.Zero OrElse cairo_surface_get_type(surface) <> CAIRO_SURFACE_TYPE_PS Then Return
                Dim sheet As Rectangle = SheetBounds(e.PageSettings)
                cairo_ps_surface_set_size(surface, sheet.Width * 72.0 / 100.0, sheet.Height * 72.0 / 100.0)
            Catch ex As Exception
                Debug.WriteLine("PrepareSheet: " & ex.Message)
            End Try
        End Sub
#End Region

    End Module

    ''' <summary>
    ''' Prints a list of page images through a PrintDocument, one image a sheet, laid by
    ''' StubPrinting.DrawPage. A subclass of PrintDocument calls Begin, QueryPage and PrintPage
    ''' from its overrides; any other PrintDocument is attached with Attach.
    ''' </summary>
    Friend Class PageImagePrinter
        ''' <summary>The images to print, in order.</summary>
        Public Pages As IList(Of Bitmap) = New List(Of Bitmap)
        Public Layout As New PageLayout
        ''' <summary>Called before each sheet with the page's index in Pages (after AutoRotate).</summary>
        Public BeforePage As Action(Of Integer, QueryPageSettingsEventArgs)
        ''' <summary>Called after each sheet is drawn with the page's index in Pages.</summary>
        Public AfterPage As Action(Of Integer, PrintPageEventArgs)

        Private m_next As Integer
        Private m_doc As PrintDocument

        ''' <summary>The index in Pages of the next page to print.</summary>
        Public ReadOnly Property NextPage As Integer
            Get
                Return m_next
            End Get
        End Property

        Public Sub Begin()
            m_next = 0
        End Sub

        Public Sub QueryPage(ByVal e As QueryPageSettingsEventArgs)
            If m_next >= Pages.Count Then Return
            Dim page As Bitmap = Pages(m_next)
            If Layout.AutoRotate Then e.PageSettings.Landscape = page.Width > page.Height
            If BeforePage IsNot Nothing Then BeforePage(m_next, e)
        End Sub

        Public Sub PrintPage(ByVal doc As PrintDocument, ByVal e As PrintPageEventArgs)
            If m_next >= Pages.Count Then
                e.HasMorePages = False
                Return
            End If
            StubPrinting.PrepareSheet(doc, e)
            StubPrinting.DrawPage(doc, Pages(m_next), e, Layout)
            If AfterPage IsNot Nothing Then AfterPage(m_next, e)
            m_next += 1
            e.HasMorePages = m_next < Pages.Count
        End Sub

        ''' <summary>Prints through a PrintDocument that is not a subclass: handles its events until Detach.</summary>
        Public Sub Attach(ByVal doc As PrintDocument)
            Detach()
            m_doc = doc
            AddHandler doc.BeginPrint, AddressOf OnBeginPrint
            AddHandler doc.QueryPageSettings, AddressOf OnQueryPageSettings
            AddHandler doc.PrintPage, AddressOf OnPrintPage
        End Sub

        Public Sub Detach()
            If m_doc Is Nothing Then Return
            RemoveHandler m_doc.BeginPrint, AddressOf OnBeginPrint
            RemoveHandler m_doc.QueryPageSettings, AddressOf OnQueryPageSettings
            RemoveHandler m_doc.PrintPage, AddressOf OnPrintPage
            m_doc = Nothing
        End Sub

        Private Sub OnBeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            Begin()
        End Sub

        Private Sub OnQueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
            QueryPage(e)
        End Sub

        Private Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            PrintPage(DirectCast(sender, PrintDocument), e)
        End Sub
    End Class

End Namespace
