Imports System.IO

Namespace Atalasoft.Pdf.TextExtract

    ''' <summary>
    ''' A PDF whose text can be read. The stream is copied to a temporary file, and its text is
    ''' extracted by poppler's pdftotext (Debian's poppler-utils).
    ''' </summary>
    Public Class PdfTextDocument
        Implements IDisposable

        Private m_tempFile As String
        Private m_password As String
        Private m_text As String

        Public Sub New(ByVal stream As Stream)
            Me.New(stream, Nothing)
        End Sub

        Public Sub New(ByVal stream As Stream, ByVal password As String)
            If stream Is Nothing Then Throw New ArgumentNullException("stream")
            m_password = password
            m_tempFile = Path.Combine(Path.GetTempPath(), "stubtext-" & Guid.NewGuid().ToString("N") & ".pdf")
            Dim oldPos As Long = -1
            If stream.CanSeek Then
                oldPos = stream.Position
                stream.Position = 0
            End If
            Using fs As New FileStream(m_tempFile, FileMode.CreateNew, FileAccess.Write)
                stream.CopyTo(fs)
            End Using
            If oldPos >= 0 Then stream.Position = oldPos
        End Sub

        ''' <summary>
        ''' A reader over the text of every page, in page order (pages end with a form feed). The
        ''' text is extracted once; the temporary copy is removed as soon as it has been read.
        ''' </summary>
        Public Function GetPdfTextReader() As PdfTextReader
            If m_text Is Nothing Then
                If m_tempFile Is Nothing Then Throw New ObjectDisposedException("PdfTextDocument")
                Try
                    Dim args As New List(Of String) From {"-enc", "UTF-8"}
                    If Not String.IsNullOrEmpty(m_password) Then
                        args.Add("-upw")
                        args.Add(m_password)
                    End If
                    args.Add(m_tempFile)
                    args.Add("-")
                    Dim text As String = "", err As String = ""
                    Dim rc As Integer = StubSupport.StubPages.RunTool("pdftotext", args, text, err)
                    If rc <> 0 Then
                        Throw New InvalidOperationException("pdftotext failed (exit code " & rc & "): " & err.Trim())
                    End If
                    m_text = text
                Finally
                    DeleteTemp()
                End Try
            End If
            Return New PdfTextReader(m_text)
        End Function

        Private Sub DeleteTemp()
            If m_tempFile IsNot Nothing Then
                Try
                    File.Delete(m_tempFile)
                Catch
                End Try
                m_tempFile = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            DeleteTemp()
        End Sub
    End Class

    ''' <summary>The text of a PDF (ReadToEnd, Close, Dispose as a TextReader).</summary>
    Public Class PdfTextReader
        Inherits StringReader

        Friend Sub New(ByVal text As String)
            MyBase.New(If(text, ""))
        End Sub
    End Class

End Namespace
