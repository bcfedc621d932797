Imports System.Drawing.Printing
Imports System.IO
Imports StubSupport

' Stand-in for Gnostice Documents: DocumentPrinter prints a file's pages (an image's frames, a
' PDF's pages) through StubPages and StubPrinting. The licence is not modelled.
Namespace Gnostice.Documents

    Public NotInheritable Class Framework
        Public Shared Sub ActivateLicense(ByVal licenseKey As String)
        End Sub
    End Class

End Namespace

Namespace Gnostice.Documents.Controls.WinForms

    ''' <summary>Values as PagePlacement's: 0 left, 1 centre, 2 right.</summary>
    Public Enum HPagePosition
        Left = 0
        Center = 1
        Right = 2
    End Enum

    ''' <summary>Values as PagePlacement's: 0 top, 1 centre, 2 bottom.</summary>
    Public Enum VPagePosition
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    ''' <summary>None: actual size; FitToPrintableArea: scaled to fit; ReduceToPrintableArea: shrunk only when larger.</summary>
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

    ''' <summary>Where a page sits within the sheet less its margins.</summary>
    Public Class PagePositioning
        Public Property Horizontal As HPagePosition
        Public Property Vertical As VPagePosition
    End Class

    Public Class PageSelection
        Public Property SelectionType As PageSelectionType
        ''' <summary>"from-to", used with CustomRange.</summary>
        Public Property CustomRange As String
    End Class

    ''' <summary>
    ''' Prints a file's pages one a sheet through PrintDocument, whose settings the caller sets; a
    ''' PDF is rendered at its printer resolution. The job is named after the file.
    ''' </summary>
    Public Class DocumentPrinter
        Public ReadOnly Property PrintDocument As New PrintDocument()
        Public Property AutoRotate As Boolean
        ''' <summary>Positions are measured from the sheet's physical edge, not the printable area's.</summary>
        Public Property OffsetHardMargins As Boolean
        Public Property PagePositioning As PagePositioning
        Public Property PageScaling As PageScalingOptions
        Public ReadOnly Property PageSelection As New PageSelection()

        ''' <summary>Nothing to do: Print is given the file.</summary>
        Public Sub LoadDocument(ByVal fileName As String, ByVal password As String)
        End Sub

        Public Sub Print(ByVal fileName As String, ByVal password As String)
            Dim printer As New PageImagePrinter()
            Select Case PageScaling
                Case PageScalingOptions.FitToPrintableArea
                    printer.Layout.Scaling = StubSupport.PageScaling.FitToArea
                Case PageScalingOptions.ReduceToPrintableArea
                    printer.Layout.Scaling = StubSupport.PageScaling.ReduceToFit
            End Select
            ' A stored position past the last one is the last one.
            printer.Layout.Horizontal = CType(Math.Min(2, CInt(PagePositioning.Horizontal)), PagePlacement)
            printer.Layout.Vertical = CType(Math.Min(2, CInt(PagePositioning.Vertical)), PagePlacement)
            printer.Layout.WithinMargins = True
            printer.Layout.OffsetHardMargins = OffsetHardMargins
            printer.Layout.AutoRotate = AutoRotate
            Dim range As String = If(PageSelection.SelectionType = PageSelectionType.CustomRange, PageSelection.CustomRange, "")
            Dim oddEven As Integer = If(PageSelection.SelectionType <= PageSelectionType.Even, CInt(PageSelection.SelectionType), 0)
            PrintDocument.DocumentName = Path.GetFileName(fileName)
            printer.PrintFile(fileName, password, Function(total) PageNumbers.Choose(total, range, oddEven, False), PrintDocument)
        End Sub

        Public Sub CloseDocument()
        End Sub

        Public Sub Dispose()
            PrintDocument.Dispose()
        End Sub
    End Class

End Namespace
