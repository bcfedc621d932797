Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports StubSupport

Namespace Gnostice.Documents

    ''' <summary>The vendor's licensing is not modelled: any key is accepted and nothing else happens.</summary>
    Public NotInheritable Class Framework
        Private Sub New()
        End Sub

        Public Shared Sub ActivateLicense(ByVal licenseKey As String)
        End Sub
    End Class

End Namespace

Namespace Gnostice.Documents.Controls.WinForms

    Public Enum HPagePosition
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum VPagePosition
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    ''' <summary>None: actual size (pixels / dpi); FitToPrintableArea: scaled up or down to fit; ReduceToPrintableArea: shrunk only when larger.</summary>
    Public Enum PageScalingOptions
        None = 0
        FitToPrintableArea = 1
        ReduceToPrintableArea = 2
    End Enum

    Public Enum PageSelectionType
        All = 0
        Odd = 1
        Even = 2
        CustomRange = 3
    End Enum

    ''' <summary>Where a page sits on its sheet, within the printable area (the sheet less its margins).</summary>
    Public Class PagePositioning
        Public Property Horizontal As HPagePosition = HPagePosition.Left
        Public Property Vertical As VPagePosition = VPagePosition.Top
    End Class

    ''' <summary>Which pages print: all, odd, even, or CustomRange ("2-5", "1,3,6-8").</summary>
    Public Class PageSelection
        Public Property SelectionType As PageSelectionType = PageSelectionType.All
        Public Property CustomRange As String = ""
    End Class

    ''' <summary>
    ''' Prints a document's pages (an image's frames, or a PDF's pages) one a sheet through its
    ''' PrintDocument, whose DefaultPageSettings and PrinterSettings the caller sets: pages are
    ''' loaded through StubPages (a PDF at the PrintDocument's printer resolution) and printed
    ''' through StubPrinting. The job is named after the file unless the caller named it.
    ''' </summary>
    Public Class DocumentPrinter
        Implements IDisposable

        Private ReadOnly m_printDocument As New PrintDocument()
        Private m_fileName As String
        Private m_password As String

        Public Sub New()
        End Sub

        Public ReadOnly Property PrintDocument As PrintDocument
            Get
                Return m_printDocument
            End Get
        End Property

        ''' <summary>Each sheet's orientation follows its page's shape.</summary>
        Public Property AutoRotate As Boolean
        ''' <summary>Positions are measured from the sheet's physical edge, not the printable area's.</summary>
        Public Property OffsetHardMargins As Boolean
        Public Property PagePositioning As New PagePositioning()
        Public Property PageScaling As PageScalingOptions = PageScalingOptions.None
        Public Property PageSelection As New PageSelection()

        Public Sub LoadDocument(ByVal fileName As String, ByVal password As String)
            Dim source As String = StubPages.NormalisePath(fileName)
            If Not File.Exists(source) Then Throw New FileNotFoundException("File not found: " & fileName, fileName)
            m_fileName = fileName
            m_password = password
        End Sub

        ''' <summary>Prints the selected pages of the file (loading it when another one is loaded).</summary>
        Public Sub Print(ByVal fileName As String, ByVal password As String)
            If Not String.IsNullOrEmpty(fileName) AndAlso fileName <> m_fileName Then LoadDocument(fileName, password)
            If m_fileName Is Nothing Then Throw New InvalidOperationException("No document is loaded.")
            Dim settings As PageSettings = m_printDocument.DefaultPageSettings
            Dim dpi As Integer = If(settings IsNot Nothing, settings.PrinterResolution.X, 0)
            If dpi <= 0 Then dpi = 300
            Dim all As List(Of Bitmap) = StubPages.LoadPages(m_fileName, dpi, If(String.IsNullOrEmpty(password), m_password, password))
            Try
                Dim range As String = ""
                Dim oddEven As Integer = 0
                Select Case PageSelection.SelectionType
                    Case PageSelectionType.Odd
                        oddEven = 1
                    Case PageSelectionType.Even
                        oddEven = 2
                    Case PageSelectionType.CustomRange
                        range = PageSelection.CustomRange
                End Select
                Dim printer As New PageImagePrinter()
                Dim pages As New List(Of Bitmap)
                For Each n As Integer In PageNumbers.Choose(all.Count, range, oddEven, False)
                    pages.Add(all(n - 1))
                Next
                If pages.Count = 0 Then Return
                printer.Pages = pages
                Select Case PageScaling
                    Case PageScalingOptions.FitToPrintableArea
                        printer.Layout.Scaling = StubSupport.PageScaling.FitToArea
                    Case PageScalingOptions.ReduceToPrintableArea
                        printer.Layout.Scaling = StubSupport.PageScaling.ReduceToFit
                    Case Else
                        printer.Layout.Scaling = StubSupport.PageScaling.ActualSize
                End Select
                Dim pp As PagePositioning = If(PagePositioning, New PagePositioning())
                printer.Layout.Horizontal = CType(Math.Max(0, Math.Min(2, CInt(pp.Horizontal))), PagePlacement)
                printer.Layout.Vertical = CType(Math.Max(0, Math.Min(2, CInt(pp.Vertical))), PagePlacement)
                printer.Layout.WithinMargins = True
                printer.Layout.OffsetHardMargins = OffsetHardMargins
                printer.Layout.AutoRotate = AutoRotate
                If String.IsNullOrEmpty(m_printDocument.DocumentName) OrElse m_printDocument.DocumentName = "document" Then
                    m_printDocument.DocumentName = Path.GetFileName(m_fileName)
                End If
                If TypeOf m_printDocument.PrintController Is PrintControllerWithStatusDialog OrElse m_printDocument.PrintController Is Nothing Then
                    m_printDocument.PrintController = New StandardPrintController()
                End If
                printer.Attach(m_printDocument)
                Try
                    m_printDocument.Print()
                Finally
                    printer.Detach()
                End Try
            Finally
                For Each bmp As Bitmap In all
                    bmp.Dispose()
                Next
            End Try
        End Sub

        Public Sub CloseDocument()
            m_fileName = Nothing
            m_password = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseDocument()
            m_printDocument.Dispose()
        End Sub
    End Class

End Namespace
