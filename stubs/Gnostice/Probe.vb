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
    Public Class PDFPrinter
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
        Public Class PDFPrinter
            Public Event BeforePrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Public Event AfterPrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Public Sub New(ByVal k As String)
            End Sub
        End Class
    End Class
End Namespace
Namespace Gnostice.PDFOne
    Public Class PDFDocument
    End Class
End Namespace
