Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

' Stand-in for Atalasoft's OCR: pages are loaded as Workspace loads them and read by Debian's
' tesseract (tesseract-ocr, tesseract-ocr-eng).
Namespace Atalasoft.Ocr

    Public Enum OcrDocumentStage
        Starting
        Recognizing
        Done
    End Enum

    Public Class OcrDocumentProgressEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal progress As Integer, ByVal stage As OcrDocumentStage)
            Me.Progress = progress
            Me.Stage = stage
        End Sub

        ''' <summary>Percent of the document done, 0 to 100.</summary>
        Public ReadOnly Property Progress As Integer
        Public ReadOnly Property ProgressIsValid As Boolean = True
        Public ReadOnly Property Stage As OcrDocumentStage
    End Class

    ''' <summary>Every page (every frame) of an image file.</summary>
    Public Class FileSystemImageSource
        Friend ReadOnly FileName As String

        Public Sub New(ByVal fileName As String, ByVal loadAllFrames As Boolean)
            Me.FileName = fileName
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

    ''' <summary>An OCR engine: Initialize, then Translate; DocumentProgress reports the share of pages done, ending at 100.</summary>
    Public MustInherit Class OcrEngine
        Public Event DocumentProgress(ByVal sender As Object, ByVal e As OcrDocumentProgressEventArgs)

        Public MustOverride Sub Initialize()

        Protected MustOverride Function RecognizePage(ByVal page As Bitmap) As String

        ''' <summary>Writes the text of every page (UTF-8, pages separated by a blank line) to outputFile.</summary>
        Public Sub Translate(ByVal source As FileSystemImageSource, ByVal mimeType As String, ByVal outputFile As String)
            RaiseEvent DocumentProgress(Me, New OcrDocumentProgressEventArgs(0, OcrDocumentStage.Starting))
            Dim pages As List(Of Bitmap) = Imaging.ImageCollection.LoadFile(source.FileName)
            Dim text As New StringBuilder()
            For i As Integer = 0 To pages.Count - 1
                Dim pageText As String = RecognizePage(pages(i))
                pages(i).Dispose()
                If i > 0 Then text.AppendLine()
                text.Append(pageText)
                If Not pageText.EndsWith(vbLf) Then text.AppendLine()
                ' 100 is reported once, when the text file is written.
                RaiseEvent DocumentProgress(Me, New OcrDocumentProgressEventArgs(Math.Min(99, CInt(Math.Floor((i + 1) * 100.0 / pages.Count))), OcrDocumentStage.Recognizing))
            Next
            File.WriteAllText(outputFile, text.ToString(), New UTF8Encoding(False))
            RaiseEvent DocumentProgress(Me, New OcrDocumentProgressEventArgs(100, OcrDocumentStage.Done))
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

End Namespace

Namespace Atalasoft.Ocr.Tesseract

    ''' <summary>OCR through tesseract; the resource path serves as its data folder when it holds .traineddata files.</summary>
    Public Class Tesseract3Engine
        Inherits OcrEngine

        Private ReadOnly m_resourcePath As String
        Private m_tessdataDir As String

        Public Sub New(ByVal resourcePath As String)
            m_resourcePath = resourcePath
        End Sub

        Public Overrides Sub Initialize()
            m_tessdataDir = {Path.Combine(m_resourcePath, "tessdata"), m_resourcePath}.FirstOrDefault(
                Function(d) Directory.Exists(d) AndAlso Directory.GetFiles(d, "*.traineddata").Length > 0)
        End Sub

        Protected Overrides Function RecognizePage(ByVal page As Bitmap) As String
            Dim tempPng As String = StubSupport.StubPages.TempPath(".png")
            Try
                page.Save(tempPng, ImageFormat.Png)
                Dim args As New List(Of String) From {tempPng, "stdout", "-l", "eng", "--dpi", CInt(Math.Round(page.HorizontalResolution)).ToString()}
                If m_tessdataDir IsNot Nothing Then args.AddRange({"--tessdata-dir", m_tessdataDir})
                Return StubSupport.StubPages.RunTool("tesseract", args)
            Finally
                File.Delete(tempPng)
            End Try
        End Function
    End Class

End Namespace
