Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.RegularExpressions
Imports StubSupport

' Stand-in for Gnostice PDFOne's PDFPrinter: pdfinfo counts the pages, StubPages renders them and
' StubPrinting prints them; the licence, ShowPrintStatus and rendering settings are not modelled.
' frmPrintPDF resolves PDFPrinter to the class below, so PDFPrinter.PDFPrinter, .PrintScaleType and
' .PrintSubRange are nested in it; unqualified PrintScaleType / PrintSubRange are the namespace's.
' Both carry the stored values: ReduceToFit 0 none, 1 reduce, 2 scale; PDFPageTypes 0 all,
' 1 odd, 2 even.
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

    Public NotInheritable Class PDFPrinter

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
            Public Property ColorMode As ColorMode
        End Class

        Public Class RenderingSettings
            Public Property ItemsToRender As ItemsToRender
            Public ReadOnly Property Image As New ImageRenderingSettings()
        End Class

        Public Class PrinterPreferences
            Public ReadOnly Property RenderingSettings As New RenderingSettings()
        End Class

        ''' <summary>
        ''' Prints a PDF's pages, one a sheet, on PrintOptions' printer at its resolution, within the
        ''' sheet less its margins. BeforePrintPage comes before each sheet is set up (e.PageBounds:
        ''' the page's size in hundredths of an inch; e.PageSettings: the sheet's, which a handler may
        ''' change) and AfterPrintPage after it is drawn; pageNumber is the page's in the document.
        ''' </summary>
        Public Class PDFPrinter
            Public Event BeforePrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As PrintPageEventArgs)
            Public Event AfterPrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As PrintPageEventArgs)

            Private m_file As String
            Private m_ownsFile As Boolean
            Private m_password As String

            Public Sub New(ByVal license As String)
            End Sub

            Public Property PrintOptions As New PrinterSettings()
            Public Property PageScaleType As PrintScaleType
            Public Property PageSubRange As PrintSubRange
            ''' <summary>The pages to print, "from-to"; empty for all.</summary>
            Public Property SelectedPages As String
            Public Property ReversePageOrder As Boolean
            ''' <summary>Each sheet's orientation follows its page's shape.</summary>
            Public Property AutoRotate As Boolean
            Public Property AutoCenter As Boolean
            ''' <summary>Positions are measured from the sheet's physical edge, not the printable area's.</summary>
            Public Property OffsetHardMargins As Boolean
            Public Property ShowPrintStatus As Boolean
            Public ReadOnly Property Preferences As New PrinterPreferences()
            ''' <summary>The file loaded, "" for a stream.</summary>
            Public ReadOnly Property InputFileName As String
            Public ReadOnly Property TotalPageCount As Integer

            Public ReadOnly Property PDFLoaded As Boolean
                Get
                    Return m_file IsNot Nothing
                End Get
            End Property

            Public Sub LoadDocument(ByVal fileName As String)
                LoadDocument(fileName, "")
            End Sub

            Public Sub LoadDocument(ByVal fileName As String, ByVal password As String)
                Open(fileName, False, password)
                _InputFileName = fileName
            End Sub

            ''' <summary>Loads from a stream, read at once.</summary>
            Public Sub LoadDocument(ByVal stream As Stream)
                Open(StubPages.TempCopy(stream), True, "")
                _InputFileName = ""
            End Sub

            Private Sub Open(ByVal fileName As String, ByVal ownsFile As Boolean, ByVal password As String)
                Dim args As New List(Of String)
                If password <> "" Then args.AddRange({"-upw", password})
                args.Add(Path.GetFullPath(fileName))
                _TotalPageCount = CInt(Regex.Match(StubPages.RunTool("pdfinfo", args), "^Pages:\s+(\d+)", RegexOptions.Multiline).Groups(1).Value)
                m_file = fileName
                m_ownsFile = ownsFile
                m_password = password
            End Sub

            ''' <summary>Prints the chosen pages as one job named jobName.</summary>
            Public Sub Print(ByVal jobName As String)
                Dim printer As New PageImagePrinter()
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
                printer.BeforePage = Sub(index, e)
                                         Dim size As SizeF = PageImagePrinter.PhysicalSize(printer.Pages(index))
                                         Dim pageBounds As New Rectangle(0, 0, CInt(Math.Round(size.Width)), CInt(Math.Round(size.Height)))
                                         RaiseEvent BeforePrintPage(Me, printer.Numbers(index), New PrintPageEventArgs(Nothing, Rectangle.Empty, pageBounds, e.PageSettings))
                                     End Sub
                printer.AfterPage = Sub(index, e) RaiseEvent AfterPrintPage(Me, printer.Numbers(index), e)
                Using doc As New PrintDocument()
                    doc.PrinterSettings = PrintOptions
                    doc.DefaultPageSettings = PrintOptions.DefaultPageSettings
                    doc.DocumentName = jobName
                    printer.PrintFile(m_file, m_password, Function(total) PageNumbers.Choose(total, SelectedPages, PageSubRange, ReversePageOrder), doc)
                End Using
            End Sub

            ''' <summary>Forgets the document (and deletes the private copy of a stream).</summary>
            Public Sub CloseDocument(ByVal freeResources As Boolean)
                If m_ownsFile Then File.Delete(m_file)
                m_file = Nothing
                m_ownsFile = False
            End Sub

            Public Sub Dispose()
                CloseDocument(True)
            End Sub
        End Class
    End Class

End Namespace
