Imports System.IO

' Stand-in for Atalasoft's PDF text extraction: the text is read by poppler's pdftotext.
Namespace Atalasoft.Pdf.TextExtract

    Public Class PdfTextDocument
        Private ReadOnly m_text As String

        ''' <summary>Reads the text of every page of the PDF in the stream (pages end with a form feed).</summary>
        Public Sub New(ByVal stream As Stream)
            Dim copy As String = StubSupport.StubPages.TempCopy(stream)
            Try
                m_text = StubSupport.StubPages.RunTool("pdftotext", {"-enc", "UTF-8", copy, "-"})
            Finally
                File.Delete(copy)
            End Try
        End Sub

        Public Function GetPdfTextReader() As PdfTextReader
            Return New PdfTextReader(m_text)
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class PdfTextReader
        Inherits StringReader

        Friend Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub
    End Class

End Namespace
