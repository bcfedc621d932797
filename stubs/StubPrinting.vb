Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Runtime.InteropServices

' Shared by the Atalasoft and Gnostice stand-ins: prints page images one a sheet through
' System.Drawing.Printing, with the fixes Mono's printing to CUPS needs (sheet size, job title).
Namespace StubSupport

    Friend Enum PageScaling
        ''' <summary>At its own resolution: physical size = pixels / dpi.</summary>
        ActualSize
        ''' <summary>At its own size, shrunk (keeping its proportions) only when larger than the area.</summary>
        ReduceToFit
        ''' <summary>Scaled up or down, keeping its proportions, to fit the area.</summary>
        FitToArea
    End Enum

    ''' <summary>Where a page image sits in the area, on one axis.</summary>
    Friend Enum PagePlacement
        Near = 0
        Center = 1
        Far = 2
    End Enum

    ''' <summary>How the page images of one job are laid on the sheets.</summary>
    Friend Class PageLayout
        Public Scaling As PageScaling
        Public Horizontal As PagePlacement
        Public Vertical As PagePlacement
        ''' <summary>The area is the sheet less its margins; otherwise the whole sheet.</summary>
        Public WithinMargins As Boolean
        ''' <summary>Positions are measured from the sheet's physical corner, not the printable area's.</summary>
        Public OffsetHardMargins As Boolean = True
        ''' <summary>Each sheet's orientation follows its page image's shape.</summary>
        Public AutoRotate As Boolean
    End Class

    ''' <summary>
    ''' The one page printer of the stand-ins (ImagePrintDocument, PDFPrinter, DocumentPrinter): it
    ''' prints Pages through a PrintDocument, one a sheet, laid out by Layout.
    ''' </summary>
    Friend Class PageImagePrinter
        Public Pages As IList(Of Bitmap)
        ''' <summary>The number of each page in its file (set by PrintFile).</summary>
        Public Numbers As List(Of Integer)
        Public Layout As New PageLayout
        ''' <summary>Called before each sheet is set up, with the page's index in Pages.</summary>
        Public BeforePage As Action(Of Integer, QueryPageSettingsEventArgs)
        ''' <summary>Called after each sheet is drawn, with the page's index in Pages.</summary>
        Public AfterPage As Action(Of Integer, PrintPageEventArgs)

        Private m_next As Integer

        ''' <summary>Prints Pages whenever doc prints.</summary>
        Public Sub Attach(ByVal doc As PrintDocument)
            AddHandler doc.BeginPrint, Sub(s, e) m_next = 0
            AddHandler doc.QueryPageSettings, AddressOf QueryPage
            AddHandler doc.PrintPage, AddressOf PrintPage
        End Sub

        ''' <summary>
        ''' Prints the pages of a file that choose picks (page numbers from the page count), rendered
        ''' at doc's printer resolution (300 dpi when it has none); nothing when none is picked.
        ''' </summary>
        Public Sub PrintFile(ByVal fileName As String, ByVal password As String, ByVal choose As Func(Of Integer, List(Of Integer)), ByVal doc As PrintDocument)
            Dim dpi As Integer = doc.DefaultPageSettings.PrinterResolution.X
            Dim all As List(Of Bitmap) = StubPages.LoadPages(fileName, If(dpi > 0, dpi, 300), password)
            Try
                Numbers = choose(all.Count)
                Pages = Numbers.Select(Function(n) all(n - 1)).ToList()
                If Pages.Count = 0 Then Return
                Attach(doc)
                doc.Print()
            Finally
                For Each bmp As Bitmap In all
                    bmp.Dispose()
                Next
            End Try
        End Sub

        Private Sub QueryPage(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
            If m_next >= Pages.Count Then Return
            If Layout.AutoRotate Then e.PageSettings.Landscape = Pages(m_next).Width > Pages(m_next).Height
            If BeforePage IsNot Nothing Then BeforePage(m_next, e)
        End Sub

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim doc As PrintDocument = DirectCast(sender, PrintDocument)
            PrepareSheet(doc, e)
            DrawPage(doc, Pages(m_next), e)
            If AfterPage IsNot Nothing Then AfterPage(m_next, e)
            m_next += 1
            e.HasMorePages = m_next < Pages.Count
        End Sub

        ''' <summary>A page image's physical size in hundredths of an inch (pixels / dpi).</summary>
        Public Shared Function PhysicalSize(ByVal page As Bitmap) As SizeF
            Return New SizeF(page.Width / page.HorizontalResolution * 100.0F, page.Height / page.VerticalResolution * 100.0F)
        End Function

        ''' <summary>The sheet of these page settings, in hundredths of an inch, landscape applied.</summary>
        Private Shared Function SheetBounds(ByVal settings As PageSettings) As Rectangle
            Dim paper As PaperSize = settings.PaperSize
            If settings.Landscape Then Return New Rectangle(0, 0, paper.Height, paper.Width)
            Return New Rectangle(0, 0, paper.Width, paper.Height)
        End Function

        ''' <summary>Draws the page image on the sheet, scaled and placed in the area by Layout.</summary>
        Private Sub DrawPage(ByVal doc As PrintDocument, ByVal page As Bitmap, ByVal e As PrintPageEventArgs)
            Dim settings As PageSettings = e.PageSettings
            Dim m As Margins = settings.Margins
            Dim area As RectangleF = SheetBounds(settings)
            If Layout.WithinMargins Then
                area = New RectangleF(m.Left, m.Top, Math.Max(1, area.Width - m.Left - m.Right), Math.Max(1, area.Height - m.Top - m.Bottom))
            End If
            Dim natural As SizeF = PhysicalSize(page)
            Dim scale As Single = Math.Min(area.Width / natural.Width, area.Height / natural.Height)
            If Layout.Scaling = PageScaling.ActualSize Then scale = 1.0F
            If Layout.Scaling = PageScaling.ReduceToFit Then scale = Math.Min(1.0F, scale)
            Dim w As Single = natural.Width * scale, h As Single = natural.Height * scale
            ' The Graphics origin is the printable area's corner (the sheet's less the hard margins);
            ' .NET moves it to the margins itself when OriginAtMargins is set.
            Dim originX As Single = 0, originY As Single = 0
            Using world As Drawing2D.Matrix = e.Graphics.Transform
                If doc.OriginAtMargins AndAlso (world.OffsetX <> 0 OrElse world.OffsetY <> 0) Then
                    originX = m.Left
                    originY = m.Top
                ElseIf Layout.OffsetHardMargins Then
                    originX = settings.HardMarginX
                    originY = settings.HardMarginY
                End If
            End Using
            e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            e.Graphics.DrawImage(page, Place(area.X, area.Width, w, Layout.Horizontal) - originX, Place(area.Y, area.Height, h, Layout.Vertical) - originY, w, h)
        End Sub

        Private Shared Function Place(ByVal start As Single, ByVal room As Single, ByVal size As Single, ByVal where As PagePlacement) As Single
            If where = PagePlacement.Center Then Return start + (room - size) / 2.0F
            If where = PagePlacement.Far Then Return start + room - size
            Return start
        End Function

#Region "Mono's printing to CUPS"
        ' Mono (6.8) prints to CUPS through a cairo PostScript surface that keeps the first sheet's
        ' size for the whole job, and it loses the job title (its DOCINFO is a structure changed on
        ' a copy). PrepareSheet gives the surface this sheet's size and the job the document's name.

        <DllImport("libcairo.so.2")>
        Private Shared Function cairo_get_target(ByVal cr As IntPtr) As IntPtr
        End Function
        <DllImport("libcairo.so.2")>
        Private Shared Function cairo_surface_get_type(ByVal surface As IntPtr) As Integer
        End Function
        <DllImport("libcairo.so.2")>
        Private Shared Sub cairo_ps_surface_set_size(ByVal surface As IntPtr, ByVal width As Double, ByVal height As Double)
        End Sub
        Private Const CAIRO_SURFACE_TYPE_PS As Integer = 2

        Private Shared Sub PrepareSheet(ByVal doc As PrintDocument, ByVal e As PrintPageEventArgs)
            Try
                Dim drawing As Assembly = GetType(Graphics).Assembly
                Dim all As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
                Dim docs As Hashtable = DirectCast(drawing.GetType("System.Drawing.Printing.PrintingServicesUnix").GetField("doc_info", all).GetValue(Nothing), Hashtable)
                Dim titleField As FieldInfo = drawing.GetType("System.Drawing.Printing.PrintingServicesUnix+DOCINFO").GetField("title", all)
                ' Held as ValueType, the boxed structure is changed in place, then stored back.
                For Each key As Object In New ArrayList(docs.Keys)
                    Dim info As ValueType = DirectCast(docs(key), ValueType)
                    titleField.SetValue(info, doc.DocumentName)
                    docs(key) = info
                Next
                ' libgdiplus's GpGraphics starts with its backend (an int) and then its cairo_t.
                Dim graphicsHandle As IntPtr = CType(GetType(Graphics).GetField("nativeObject", all).GetValue(e.Graphics), IntPtr)
                Dim surface As IntPtr = cairo_get_target(Marshal.ReadIntPtr(graphicsHandle, IntPtr.Size))
                If cairo_surface_get_type(surface) <> CAIRO_SURFACE_TYPE_PS Then Return
                Dim sheet As Rectangle = SheetBounds(e.PageSettings)
                cairo_ps_surface_set_size(surface, sheet.Width * 72.0 / 100.0, sheet.Height * 72.0 / 100.0)
            Catch ex As Exception
                Debug.WriteLine("PrepareSheet: " & ex.Message)
            End Try
        End Sub
#End Region
    End Class

End Namespace
