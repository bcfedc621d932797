Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports StubSupport

' The shape of these names is what frmPrintPDF compiles against: with Imports
' Gnostice.PDFOne.PDFPrinter, VB resolves the unqualified PDFPrinter to the class
' Gnostice.PDFOne.PDFPrinter.PDFPrinter, so PDFPrinter.PDFPrinter (the printer),
' PDFPrinter.PrintScaleType and PDFPrinter.PrintSubRange are nested in that class, while the
' unqualified PrintScaleType / PrintSubRange and Gnostice.PDFOne.PDFPrinter.PrintScaleType are
' the namespace's enums. Both sets carry the stored values: ReduceToFit 0 none, 1 reduce,
' 2 scale; PDFPageTypes 0 all, 1 odd, 2 even.
Namespace Gnostice.PDFOne.PDFPrinter

    Public Enum PrintScaleType
        DontScale = 0
        ReduceOnly = 1
        Scale = 2
    End Enum

    Public Enum PrintSubRange
        AllPages = 0
        OddPagesOnly = 1
        EvenPagesOnly = 2
    End Enum

    ''' <summary>Holds the printer class and its enums (see the note at the top of this file).</summary>
    Public NotInheritable Class PDFPrinter

        Private Sub New()
        End Sub

        ''' <summary>None: actual size; ReduceOnly: shrunk to the sheet only when larger; Scale: fitted to the sheet.</summary>
        Public Enum PrintScaleType
            None = 0
            ReduceOnly = 1
            Scale = 2
        End Enum

        Public Enum PrintSubRange
            AllPages = 0
            OddPagesOnly = 1
            EvenPagesOnly = 2
        End Enum

        Public Class ImageRenderingSettings
            Public Property ColorMode As Gnostice.PDFOne.ColorMode = Gnostice.PDFOne.ColorMode.HighColor
        End Class

        Public Class RenderingSettings
            Public Property ItemsToRender As Gnostice.PDFOne.ItemsToRender = Gnostice.PDFOne.ItemsToRender.ImagesAndText
            Public ReadOnly Property Image As New ImageRenderingSettings()
        End Class

        Public Class PrinterPreferences
            Public ReadOnly Property RenderingSettings As New RenderingSettings()
        End Class

        ''' <summary>
        ''' Prints a PDF's pages. Print renders the chosen pages (through StubPages, at
        ''' PrintOptions.DefaultPageSettings.PrinterResolution) and prints them one a sheet on
        ''' PrintOptions' printer (through StubPrinting). For each page, BeforePrintPage comes
        ''' before its sheet is set up - its e.PageBounds are the PDF page's bounds (hundredths of
        ''' an inch) and its e.PageSettings the sheet's, which a handler may change (Landscape) -
        ''' and AfterPrintPage after the sheet is drawn; pageNumber is the page's number in the
        ''' document. The sheet's margins (PrintOptions.DefaultPageSettings.Margins) bound the
        ''' area a page is scaled into. The license, ShowPrintStatus and the rendering settings
        ''' are kept but not modelled (the page is always rendered in full colour, silently).
        ''' </summary>
        Public Class PDFPrinter
            Implements IDisposable

            Public Event BeforePrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As PrintPageEventArgs)
            Public Event AfterPrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As PrintPageEventArgs)

            Private m_file As String
            Private m_ownsFile As Boolean
            Private m_password As String
            Private m_inputFileName As String = ""
            Private m_pageCount As Integer
            Private m_pages As List(Of Bitmap)
            Private m_pageNumbers As List(Of Integer)

            Public Sub New()
            End Sub

            Public Sub New(ByVal license As String)
            End Sub

            Public Property PrintOptions As PrinterSettings = New PrinterSettings()
            Public Property PageScaleType As PrintScaleType = PrintScaleType.ReduceOnly
            Public Property PageSubRange As PrintSubRange = PrintSubRange.AllPages
            ''' <summary>The pages to print, e.g. "2-5" or "1,3,6-8"; empty for all.</summary>
            Public Property SelectedPages As String = ""
            Public Property ReversePageOrder As Boolean
            ''' <summary>Each sheet's orientation follows its page's shape.</summary>
            Public Property AutoRotate As Boolean
            ''' <summary>Each page is centred on its sheet (otherwise at the top left of the area).</summary>
            Public Property AutoCenter As Boolean
            ''' <summary>Positions are measured from the sheet's physical edge, not the printable area's.</summary>
            Public Property OffsetHardMargins As Boolean
            Public Property ShowPrintStatus As Boolean
            Public ReadOnly Property Preferences As New PrinterPreferences()

            Public ReadOnly Property PDFLoaded As Boolean
                Get
                    Return m_file IsNot Nothing
                End Get
            End Property

            Public ReadOnly Property InputFileName As String
                Get
                    Return m_inputFileName
                End Get
            End Property

            Public ReadOnly Property TotalPageCount As Integer
                Get
                    Return m_pageCount
                End Get
            End Property

            Public Sub LoadDocument(ByVal fileName As String)
                LoadDocument(fileName, "")
            End Sub

            Public Sub LoadDocument(ByVal fileName As String, ByVal password As String)
                CloseDocument(True)
                Dim source As String = StubPages.NormalisePath(fileName)
                If Not File.Exists(source) Then Throw New FileNotFoundException("File not found: " & fileName, fileName)
                Open(source, False, password)
                m_inputFileName = fileName
            End Sub

            ''' <summary>Loads from a stream (read at once: the stream may be closed afterwards).</summary>
            Public Sub LoadDocument(ByVal stream As Stream)
                CloseDocument(True)
                Dim copy As String = Gnostice.PDFOne.PDFDocument.NewTempPdf()
                Using fs As New FileStream(copy, FileMode.Create, FileAccess.Write)
                    stream.CopyTo(fs)
                End Using
                Try
                    Open(copy, True, "")
                Catch
                    Gnostice.PDFOne.PDFDocument.DeleteQuietly(copy)
                    Throw
                End Try
                m_inputFileName = ""
            End Sub

            Private Sub Open(ByVal fileName As String, ByVal ownsFile As Boolean, ByVal password As String)
                Dim args As New List(Of String)
                If Not String.IsNullOrEmpty(password) Then
                    args.Add("-upw")
                    args.Add(password)
                End If
                args.Add(Path.GetFullPath(fileName))
                Dim stdOut As String = "", stdErr As String = ""
                Dim rc As Integer = StubPages.RunTool("pdfinfo", args, stdOut, stdErr)
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(stdOut, "^Pages:\s+(\d+)", System.Text.RegularExpressions.RegexOptions.Multiline)
                If rc <> 0 OrElse Not m.Success Then Throw New InvalidOperationException("Cannot open PDF " & fileName & ": " & stdErr.Trim())
                m_pageCount = CInt(m.Groups(1).Value)
                m_file = fileName
                m_ownsFile = ownsFile
                m_password = password
            End Sub

            ''' <summary>Prints the chosen pages as one job named jobName.</summary>
            Public Sub Print(ByVal jobName As String)
                If m_file Is Nothing Then Throw New InvalidOperationException("No PDF document is loaded.")
                m_pageNumbers = PageNumbers.Choose(m_pageCount, SelectedPages, CInt(PageSubRange), ReversePageOrder)
                If m_pageNumbers.Count = 0 Then Return
                Dim pageSettings As PageSettings = PrintOptions.DefaultPageSettings
                Dim dpi As Integer = pageSettings.PrinterResolution.X
                If dpi <= 0 Then dpi = 300
                Dim all As List(Of Bitmap) = StubPages.LoadPages(m_file, dpi, m_password)
                Try
                    m_pages = New List(Of Bitmap)
                    For Each n As Integer In m_pageNumbers
                        If n <= all.Count Then m_pages.Add(all(n - 1))
                    Next
                    Dim printer As New PageImagePrinter()
                    printer.Pages = m_pages
                    Select Case PageScaleType
                        Case PrintScaleType.None
                            printer.Layout.Scaling = PageScaling.ActualSize
                        Case PrintScaleType.Scale
                            printer.Layout.Scaling = PageScaling.FitToArea
                        Case Else
                            printer.Layout.Scaling = PageScaling.ReduceToFit
                    End Select
                    printer.Layout.Horizontal = If(AutoCenter, PagePlacement.Center, PagePlacement.Near)
                    printer.Layout.Vertical = printer.Layout.Horizontal
                    printer.Layout.WithinMargins = True
                    printer.Layout.OffsetHardMargins = OffsetHardMargins
                    printer.Layout.AutoRotate = AutoRotate
                    printer.BeforePage = AddressOf OnBeforePage
                    printer.AfterPage = AddressOf OnAfterPage
                    Using doc As New PrintDocument()
                        doc.PrinterSettings = PrintOptions
                        doc.DefaultPageSettings = pageSettings
                        doc.DocumentName = jobName
                        doc.PrintController = New StandardPrintController()
                        printer.Attach(doc)
                        Try
                            doc.Print()
                        Finally
                            printer.Detach()
                        End Try
                    End Using
                Finally
                    For Each bmp As Bitmap In all
                        bmp.Dispose()
                    Next
                    m_pages = Nothing
                End Try
            End Sub

            Private Sub OnBeforePage(ByVal index As Integer, ByVal e As QueryPageSettingsEventArgs)
                Dim size As SizeF = StubPrinting.PhysicalSize(m_pages(index))
                Dim pageBounds As New Rectangle(0, 0, CInt(Math.Round(size.Width)), CInt(Math.Round(size.Height)))
                Dim args As New PrintPageEventArgs(Nothing, StubPrinting.MarginArea(e.PageSettings), pageBounds, e.PageSettings)
                RaiseEvent BeforePrintPage(Me, m_pageNumbers(index), args)
            End Sub

            Private Sub OnAfterPage(ByVal index As Integer, ByVal e As PrintPageEventArgs)
                RaiseEvent AfterPrintPage(Me, m_pageNumbers(index), e)
            End Sub

            ''' <summary>Forgets the document (and deletes the private copy of a stream).</summary>
            Public Sub CloseDocument(ByVal freeResources As Boolean)
                If m_file IsNot Nothing AndAlso m_ownsFile Then Gnostice.PDFOne.PDFDocument.DeleteQuietly(m_file)
                m_file = Nothing
                m_ownsFile = False
                m_password = Nothing
                m_pageCount = 0
                m_inputFileName = ""
            End Sub

            Public Sub CloseDocument()
                CloseDocument(True)
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                CloseDocument(True)
            End Sub
        End Class
    End Class

End Namespace
