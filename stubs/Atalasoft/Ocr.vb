Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

Namespace Atalasoft.Ocr

    Public Enum OcrDocumentStage
        Starting = 0
        Recognizing = 1
        Writing = 2
        Done = 3
    End Enum

    Public Class OcrDocumentProgressEventArgs
        Inherits EventArgs

        Private ReadOnly m_progress As Integer
        Private ReadOnly m_valid As Boolean
        Private ReadOnly m_stage As OcrDocumentStage
        Private ReadOnly m_page As Integer
        Private ReadOnly m_pageCount As Integer

        Public Sub New(ByVal progress As Integer, ByVal progressIsValid As Boolean, ByVal stage As OcrDocumentStage, ByVal pageIndex As Integer, ByVal pageCount As Integer)
            m_progress = progress
            m_valid = progressIsValid
            m_stage = stage
            m_page = pageIndex
            m_pageCount = pageCount
        End Sub

        ''' <summary>Percent of the document done, 0 to 100.</summary>
        Public ReadOnly Property Progress As Integer
            Get
                Return m_progress
            End Get
        End Property

        Public ReadOnly Property ProgressIsValid As Boolean
            Get
                Return m_valid
            End Get
        End Property

        Public ReadOnly Property Stage As OcrDocumentStage
            Get
                Return m_stage
            End Get
        End Property

        Public ReadOnly Property PageIndex As Integer
            Get
                Return m_page
            End Get
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return m_pageCount
            End Get
        End Property
    End Class

    ''' <summary>Pages handed to an OCR engine.</summary>
    Public MustInherit Class ImageSource
        Implements IDisposable

        ''' <summary>The pages to recognise, in order.</summary>
        Friend MustOverride Function LoadPages() As List(Of Bitmap)

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The pages of image files (every frame when loadAllFrames, else the first).</summary>
    Public Class FileSystemImageSource
        Inherits ImageSource

        Private ReadOnly m_files As String()
        Private ReadOnly m_allFrames As Boolean

        Public Sub New(ByVal fileName As String, ByVal loadAllFrames As Boolean)
            Me.New(New String() {fileName}, loadAllFrames)
        End Sub

        Public Sub New(ByVal fileNames As String(), ByVal loadAllFrames As Boolean)
            If fileNames Is Nothing OrElse fileNames.Length = 0 Then Throw New ArgumentException("No file given.")
            m_files = fileNames
            m_allFrames = loadAllFrames
        End Sub

        Friend Overrides Function LoadPages() As List(Of Bitmap)
            Dim result As New List(Of Bitmap)
            For Each f As String In m_files
                Dim loaded As New List(Of Bitmap)
                For Each img As Atalasoft.Imaging.AtalaImage In Atalasoft.Imaging.ImageCollection.LoadFile(f)
                    loaded.Add(img.Bitmap)
                Next
                If Not m_allFrames Then
                    For i As Integer = 1 To loaded.Count - 1
                        loaded(i).Dispose()
                    Next
                    loaded.RemoveRange(1, loaded.Count - 1)
                End If
                result.AddRange(loaded)
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' An OCR engine: Initialize, then Translate an image source to a text file; DocumentProgress
    ''' reports the share of pages done, ending at 100.
    ''' </summary>
    Public MustInherit Class OcrEngine
        Implements IDisposable

        Private m_initialized As Boolean

        Public Event DocumentProgress(ByVal sender As Object, ByVal e As OcrDocumentProgressEventArgs)

        Public Overridable Sub Initialize()
            m_initialized = True
        End Sub

        Public Overridable Sub ShutDown()
            m_initialized = False
        End Sub

        Public ReadOnly Property IsInitialized As Boolean
            Get
                Return m_initialized
            End Get
        End Property

        ''' <summary>Recognises one page and returns its text.</summary>
        Protected Friend MustOverride Function RecognizePage(ByVal page As Bitmap) As String

        Protected Overridable Sub OnDocumentProgress(ByVal e As OcrDocumentProgressEventArgs)
            RaiseEvent DocumentProgress(Me, e)
        End Sub

        ''' <summary>
        ''' Recognises every page of the source and writes the text (UTF-8, pages separated by a
        ''' blank line) to outputFile. Only "text/plain" is written.
        ''' </summary>
        Public Overridable Sub Translate(ByVal source As ImageSource, ByVal mimeType As String, ByVal outputFile As String)
            If Not m_initialized Then Throw New InvalidOperationException("The OCR engine is not initialized.")
            If source Is Nothing Then Throw New ArgumentNullException("source")
            If String.IsNullOrEmpty(outputFile) Then Throw New ArgumentException("No output file given.")
            If Not String.Equals(mimeType, "text/plain", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("The OCR stand-in writes text/plain only, not " & mimeType & ".")
            End If
            OnDocumentProgress(New OcrDocumentProgressEventArgs(0, True, OcrDocumentStage.Starting, 0, 0))
            Dim pages As List(Of Bitmap) = source.LoadPages()
            Dim text As New StringBuilder()
            Try
                For i As Integer = 0 To pages.Count - 1
                    Dim pageText As String = RecognizePage(pages(i))
                    If i > 0 Then text.AppendLine()
                    text.Append(pageText)
                    If Not pageText.EndsWith(vbLf) Then text.AppendLine()
                    Dim pct As Integer = CInt(Math.Floor((i + 1) * 100.0 / pages.Count))
                    ' 100 is reported once, when the text file is written.
                    pct = Math.Min(pct, 99)
                    OnDocumentProgress(New OcrDocumentProgressEventArgs(pct, True, OcrDocumentStage.Recognizing, i, pages.Count))
                Next
            Finally
                For Each p As Bitmap In pages
                    p.Dispose()
                Next
            End Try
            File.WriteAllText(outputFile, text.ToString(), New UTF8Encoding(False))
            OnDocumentProgress(New OcrDocumentProgressEventArgs(100, True, OcrDocumentStage.Done, pages.Count - 1, pages.Count))
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            m_initialized = False
        End Sub
    End Class

End Namespace

Namespace Atalasoft.Ocr.Tesseract

    ''' <summary>
    ''' OCR through Debian's tesseract (tesseract-ocr, tesseract-ocr-eng). The resource path is
    ''' used as tesseract's data folder only when it holds .traineddata files; otherwise
    ''' tesseract's own data serve.
    ''' </summary>
    Public Class Tesseract3Engine
        Inherits OcrEngine

        Private ReadOnly m_resourcePath As String
        Private m_language As String = "eng"
        Private m_tessdataDir As String

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(ByVal resourcePath As String)
            m_resourcePath = resourcePath
        End Sub

        Public ReadOnly Property ResourcePath As String
            Get
                Return m_resourcePath
            End Get
        End Property

        ''' <summary>Tesseract language code(s), e.g. "eng" or "eng+deu".</summary>
        Public Property Language As String
            Get
                Return m_language
            End Get
            Set(ByVal value As String)
                m_language = value
            End Set
        End Property

        Public Overrides Sub Initialize()
            m_tessdataDir = Nothing
            If Not String.IsNullOrEmpty(m_resourcePath) Then
                Dim dir As String = StubSupport.StubPages.NormalisePath(m_resourcePath)
                For Each candidate As String In New String() {Path.Combine(dir, "tessdata"), dir}
                    If Directory.Exists(candidate) AndAlso Directory.GetFiles(candidate, "*.traineddata").Length > 0 Then
                        m_tessdataDir = candidate
                        Exit For
                    End If
                Next
            End If
            Dim so As String = "", se As String = ""
            Dim rc As Integer
            Try
                rc = StubSupport.StubPages.RunTool("tesseract", New String() {"--version"}, so, se)
            Catch ex As Exception
                Throw New InvalidOperationException("tesseract cannot be started (install tesseract-ocr): " & ex.Message, ex)
            End Try
            If rc <> 0 Then Throw New InvalidOperationException("tesseract --version failed: " & (se & so).Trim())
            MyBase.Initialize()
        End Sub

        Protected Friend Overrides Function RecognizePage(ByVal page As Bitmap) As String
            Dim tempPng As String = Path.Combine(Path.GetTempPath(), "stubocr-" & Guid.NewGuid().ToString("N") & ".png")
            Try
                page.Save(tempPng, ImageFormat.Png)
                Dim inv = Globalization.CultureInfo.InvariantCulture
                Dim args As New List(Of String)
                args.Add(tempPng)
                args.Add("stdout")
                If m_tessdataDir IsNot Nothing Then
                    args.Add("--tessdata-dir")
                    args.Add(m_tessdataDir)
                End If
                If Not String.IsNullOrEmpty(m_language) Then
                    args.Add("-l")
                    args.Add(m_language)
                End If
                Dim dpi As Integer = CInt(Math.Round(page.HorizontalResolution))
                If dpi >= 70 Then
                    args.Add("--dpi")
                    args.Add(dpi.ToString(inv))
                End If
                Dim text As String = "", err As String = ""
                Dim rc As Integer = StubSupport.StubPages.RunTool("tesseract", args, text, err)
                If rc <> 0 Then
                    Throw New InvalidOperationException("tesseract failed (exit code " & rc & "): " & err.Trim())
                End If
                Return text
            Finally
                Try
                    File.Delete(tempPng)
                Catch
                End Try
            End Try
        End Function
    End Class

End Namespace
