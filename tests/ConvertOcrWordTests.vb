' Runs the helper program end to end for three print styles: Convert (PDF to TIFF), PerformOCR
' (keyword search) and Word (HTML printing). Each test writes a request XML into a fresh temp
' folder, runs the program through the shared support module, then checks the files, profile
' settings and log lines it leaves behind. The inputs are built here: small hand-written PDFs, a
' rendered PNG, and a PageSettings.xml placed in the program's settings folder and restored
' afterwards. Tests share the current profile, the log and the temp folder, so each one seeds the
' settings it asserts on and deletes its marker file at the end.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text

''' <summary>
''' JOBS P6 (convert to TIFF), P7 (find keywords by text, then OCR) and P8 (print HTML with Word),
''' each through PrintHelperEx started on a request file as its users start it.
''' </summary>
<Collection("PrintHelperEx")>
Public Class ConvertOcrWordTests
    ''' <summary>
    ''' Sent as the request's Section element and also read back as the profile section where the
    ''' program stores its results, such as SavedTIFFilename and OCRProgress.
    ''' </summary>
    Private Const Section As String = "AutoPrint"

    ''' <summary>
    ''' A new instance is built for every test, so the test profile is made current before each one
    ''' runs.
    ''' </summary>
    Public Sub New()
        UseProfile()
    End Sub

    ' ---------------------------------------------------------------- P6: convert to TIFF

    <Fact>
    Public Sub ConvertingATwoPagePdfGivesOneTiffAPageAndAMultiPageTiff()
        Dim folder As String = NewWorkDir()
        ' The PDF name carries the unique folder name, and every expected output is derived from
        ' its stem in the same folder.
        Dim pdf As String = Path.Combine(folder, "conv_" & Path.GetFileName(folder) & ".pdf")
        ' Portrait then landscape, so each output frame can be matched to its page by orientation.
        MakePdf(pdf, New Size(612, 792), New Size(792, 612))
        ' Cleared first so the assertion below can only pass if this run wrote the value.
        SetSetting(Section, "SavedTIFFilename", "")
        Dim request As String = WriteRequest(folder, pdf, "Convert", Section)

        ' RunPrintHelper waits up to 300000 ms for the program and returns its exit code.
        Assert.Equal(0, RunPrintHelper(request))

        ' Expected layout: one file per page named stem-N.tif plus a combined stem.tif, and the
        ' combined path is the one saved in the setting.
        Dim stem As String = Path.Combine(folder, Path.GetFileNameWithoutExtension(pdf))
        Dim multi As String = stem & ".tif"
        Assert.Equal(multi, GetSetting(Profile, Section, "SavedTIFFilename", ""))
        Assert.True(File.Exists(stem & "-1.tif"), "page 1 TIFF")
        Assert.True(File.Exists(stem & "-2.tif"), "page 2 TIFF")
        ' No third file, so exactly one TIFF is written per PDF page.
        Assert.False(File.Exists(stem & "-3.tif"))
        ' Pages rendered at 300 DPI: Letter portrait, then Letter landscape.
        Assert.Equal(New List(Of Size) From {New Size(2550, 3300)}, TiffFrameSizes(stem & "-1.tif"))
        ' The landscape page swaps the sizes: 792 pt / 72 × 300 = 3300 px wide, and 612 pt / 72 ×
        ' 300 = 2550 px high.
        Assert.Equal(New List(Of Size) From {New Size(3300, 2550)}, TiffFrameSizes(stem & "-2.tif"))
        ' The combined TIFF keeps the pages in their PDF order.
        Assert.Equal(New List(Of Size) From {New Size(2550, 3300), New Size(3300, 2550)}, TiffFrameSizes(multi))
        ' tiffinfo prints one "TIFF Directory at offset" per frame, so the three counts check that
        ' both frames exist, are JPEG-compressed and carry 300 DPI tags.
        Dim info As String = RunTool("tiffinfo", """" & multi & """")
        Assert.Equal(2, CountOf(info, "TIFF Directory at offset"))
        Assert.Equal(2, CountOf(info, "Compression Scheme: JPEG"))
        Assert.Equal(2, CountOf(info, "Resolution: 300, 300 pixels/inch"))
        ' OCR of the first page shows the PDF text was actually rendered, not just a blank page of
        ' the right size.
        Assert.Contains("Page 1", PageText(stem & "-1.tif"))
        ' The program removes the request file once it has handled it.
        Assert.False(File.Exists(request))
    End Sub

    <Fact>
    Public Sub ConvertingAMissingFileSetsSavedTiffFilenameToError()
        Dim folder As String = NewWorkDir()
        ' This path is never created, so the conversion has no input.
        Dim missing As String = Path.Combine(folder, "missing_" & Path.GetFileName(folder) & ".pdf")
        SetSetting(Section, "SavedTIFFilename", "")
        Dim request As String = WriteRequest(folder, missing, "Convert", Section)

        ' The exit code is not checked here; only the setting, the log and the absence of output
        ' count.
        RunPrintHelper(request)

        Assert.Equal("Error", GetSetting(Profile, Section, "SavedTIFFilename", ""))
        ' Log entries are tab-separated as method, level, message, so this matches one whole entry
        ' from its start.
        Assert.Contains("ConvertToTiffEx" & vbTab & "ERROR" & vbTab & "Error occurred at line 4.", LogText())
        Assert.Empty(Directory.GetFiles(folder, "*.tif"))
    End Sub

    ' ---------------------------------------------------------------- P7: find keywords

    <Fact>
    Public Sub APdfWithTextHoldingTheSecondKeywordWritesTheMarkerWithoutOcr()
        Dim folder As String = NewWorkDir()
        ' The item id fixes the marker path in the shared temp folder, and a fresh id keeps
        ' earlier leftovers from satisfying the checks.
        Dim id As String = NewItemId()
        Dim pdf As String = Path.Combine(folder, "text_" & id & ".pdf")
        ' The PDF has a real text layer, so text extraction can find the keyword without OCR. The
        ' word is capitalised here but lower case in the keyword list.
        MakeTextPdf(pdf, "Quarterly statement", "Account number 1234 for the Quokka Company")
        Dim marker As String = MarkerFor(id)

        ' Keywords are separated by "::" and may have spaces around them. The first keyword is
        ' absent, so the marker must name the second.
        Dim request As String = WriteOcrRequest(folder, pdf, id, "pelican :: quokka")
        Assert.Equal(0, RunPrintHelper(request))

        Assert.True(File.Exists(marker), "marker written")
        ' The marker holds two lines: the input's file name, then the keyword as it was spelled in
        ' the list.
        Assert.Equal(New String() {Path.GetFileName(pdf), "quokka"}, File.ReadAllLines(marker))
        ' Written by the text search; the OCR path (ConvertToText) never ran for it.
        Dim log As String = LogText()
        Assert.Contains("ExtractPDFText" & vbTab & "INFO" & vbTab & "Writing keyword file: " & marker, log)
        Assert.DoesNotContain("ConvertToText" & vbTab & "INFO" & vbTab & "Writing keyword file: " & marker, log)
        ' ConvertToText still logs the marker path, so the OCR step is entered, but it does not
        ' write the marker a second time.
        Assert.Contains("ConvertToText" & vbTab & "INFO" & vbTab & "ExtractedTextFile: " & marker, log)
        Assert.False(File.Exists(pdf), "input deleted")
        ' Progress reaches 100 even though the text search alone found the keyword.
        Assert.Equal("100", GetSetting(Profile, Section, "OCRProgress", ""))
        File.Delete(marker)
    End Sub

    <Fact>
    Public Sub AnImageShowingAKeywordIsOcredAndWritesTheMarker()
        Dim folder As String = NewWorkDir()
        Dim id As String = NewItemId()
        Dim png As String = Path.Combine(folder, "picture_" & id & ".png")
        ' The text is drawn on an 800×300 white image, so only OCR can find the keyword.
        Using bmp As Bitmap = TextImage(800, 300, "Invoice PINEAPPLE total")
            bmp.Save(png, ImageFormat.Png)
        End Using
        Dim marker As String = MarkerFor(id)

        ' Here "::" has no spaces around it.
        Dim request As String = WriteOcrRequest(folder, png, id, "mango::pineapple")
        Assert.Equal(0, RunPrintHelper(request))

        Assert.True(File.Exists(marker), "marker written")
        Assert.Equal(New String() {Path.GetFileName(png), "pineapple"}, File.ReadAllLines(marker))
        Dim log As String = LogText()
        Assert.Contains("ConvertToText" & vbTab & "INFO" & vbTab & "Writing keyword file: " & marker, log)
        Assert.Contains("OCRProgress: 100; ProgressIsValid: True", log)
        Assert.Equal("100", GetSetting(Profile, Section, "OCRProgress", ""))
        Assert.False(File.Exists(png), "input deleted")
        ' No intermediate image files named AfterImageProcessing may be left in the input folder.
        Assert.Empty(Directory.GetFiles(folder, "*AfterImageProcessing*"))
        ' The marker lives in the shared temp folder, so it is removed to keep later tests
        ' independent.
        File.Delete(marker)
    End Sub

    <Fact>
    Public Sub NoKeywordFoundWritesNoMarker()
        Dim folder As String = NewWorkDir()
        Dim id As String = NewItemId()
        Dim pdf As String = Path.Combine(folder, "plain_" & id & ".pdf")
        MakeTextPdf(pdf, "Nothing of interest in this letter")
        Dim marker As String = MarkerFor(id)
        ' Cleared so that the value 100 checked below must come from this run.
        SetSetting(Section, "OCRProgress", "")

        ' Neither keyword occurs in the PDF text.
        Dim request As String = WriteOcrRequest(folder, pdf, id, "zeppelin::kangaroo")
        Assert.Equal(0, RunPrintHelper(request))

        Assert.False(File.Exists(marker))
        Assert.Equal("100", GetSetting(Profile, Section, "OCRProgress", ""))
        Assert.False(File.Exists(pdf), "input deleted")
        ' The OCR text is written beside the input, not over it.
        Assert.Contains("interest", File.ReadAllText(Path.ChangeExtension(pdf, ".txt")))
        ' The request file is removed even when no keyword matched.
        Assert.False(File.Exists(request))
    End Sub

    <Fact>
    Public Sub AnExistingMarkerIsNotOverwritten()
        Dim folder As String = NewWorkDir()
        Dim id As String = NewItemId()
        Dim pdf As String = Path.Combine(folder, "again_" & id & ".pdf")
        MakeTextPdf(pdf, "The OSTRICH report")
        Dim marker As String = MarkerFor(id)
        ' A marker with known content is put in place before the program runs.
        File.WriteAllText(marker, "earlier" & Environment.NewLine)

        Dim request As String = WriteOcrRequest(folder, pdf, id, "ostrich")
        Assert.Equal(0, RunPrintHelper(request))

        ' The content is unchanged, newline included, so the program did not write over the file.
        Assert.Equal("earlier" & Environment.NewLine, File.ReadAllText(marker))
        Assert.Contains("Keyword file already exists: " & marker, LogText())
        Assert.False(File.Exists(pdf), "input deleted")
        File.Delete(marker)
    End Sub

    ' ---------------------------------------------------------------- P8: HTML with Word

    <Fact>
    Public Sub WordPrintsAnHtmFileWithTheSavedPageAndPrinterSettings()
        ' Distinct margin values let each one be traced to its own key in the recorded line, for
        ' example left:=40 becomes LeftMargin=40.
        Dim line As String = PrintWithWord(PageSettingsXml(landscape:=True, left:=40, right:=50, top:=60, bottom:=70,
                                                           printer:="PDF", copies:=2, collate:=True, fromPage:=2, toPage:=3))
        ' Each check includes the trailing semicolon, so a value such as Copies=2 cannot be
        ' matched by a longer one like Copies=20.
        Assert.Contains("Printer=PDF;", line)
        Assert.Contains("TopMargin=60;", line)
        Assert.Contains("BottomMargin=70;", line)
        Assert.Contains("LeftMargin=40;", line)
        Assert.Contains("RightMargin=50;", line)
        Assert.Contains("Orientation=wdOrientLandscape;", line)
        ' PrintRange SomePages comes out as wdPrintRangeOfPages, and FromPage 2 with ToPage 3
        ' comes out as Pages=2-3.
        Assert.Contains("Range=wdPrintRangeOfPages;", line)
        Assert.Contains("Copies=2;", line)
        Assert.Contains("Pages=2-3;", line)
        Assert.Contains("Collate=True;", line)
        Assert.Contains("ReadOnly=True", line)
    End Sub

    ''' <summary>
    ''' Prints an .htm file with PrintStyle Word under these saved page settings (put back after)
    ''' and returns the Word stand-in's line for it, once the job ended well and left the file.
    ''' </summary>
    Private Shared Function PrintWithWord(ByVal pageSettings As String) As String
        Dim folder As String = NewWorkDir()
        Dim htm As String = Path.Combine(folder, "page_" & Path.GetFileName(folder) & ".htm")
        File.WriteAllText(htm, "<html><body><p>Hello from the test</p></body></html>")
        Dim settingsFile As String = AppDataFile("PageSettings.xml")
        ' Nothing records that no settings file existed, so the Finally block deletes the file
        ' instead of writing it back.
        Dim before As String = If(File.Exists(settingsFile), File.ReadAllText(settingsFile), Nothing)
        Try
            ' The settings folder may not exist yet, and WriteAllText needs it to.
            Directory.CreateDirectory(Path.GetDirectoryName(settingsFile))
            File.WriteAllText(settingsFile, pageSettings)
            Dim request As String = WriteRequest(folder, htm, "Word", Section)
            Assert.Equal(0, RunPrintHelper(request))
            Assert.Contains("PrintHTMLW" & vbTab & "INFO" & vbTab & "Successfully printed " & htm, LogText())
            Assert.False(File.Exists(request))
            ' The Word style leaves its input in place, whereas PerformOCR deletes its input.
            Assert.True(File.Exists(htm), "the HTML file is left as it was")
            ' WordLineFor returns Nothing when no recorded line names this file, which the next
            ' assertion rejects.
            Dim line As String = WordLineFor(htm)
            Assert.NotNull(line)
            Return line
        Finally
            ' Runs even when an assertion fails, so later tests see the original page settings.
            If before Is Nothing Then
                File.Delete(settingsFile)
            Else
                File.WriteAllText(settingsFile, before)
            End If
        End Try
    End Function

    ' ---------------------------------------------------------------- helpers

    Private Shared Function NewItemId() As String
        ' "item" followed by the first 12 hex digits of a new GUID, which gives a marker name
        ' unique to this test.
        Return "item" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    ''' <summary>The marker file ConvertToText writes: the user temp folder, ItemEntryId, ".txt".</summary>
    Private Shared Function MarkerFor(ByVal itemEntryId As String) As String
        ' Plain concatenation relies on GetTempPath ending with a directory separator.
        Return Path.GetTempPath() & itemEntryId & ".txt"
    End Function

    Private Shared Function WriteOcrRequest(ByVal folder As String, ByVal file As String, ByVal itemEntryId As String, ByVal keywords As String) As String
        ' XElement.ToString escapes the text. WriteRequest then inserts these two elements just
        ' before the closing PrintRequest tag.
        Dim extra As String = New XElement("ItemEntryId", itemEntryId).ToString() & New XElement("KeywordList", keywords).ToString()
        Return WriteRequest(folder, file, "PerformOCR", Section, extraXml:=extra)
    End Function

    ''' <summary>A file in the folder PrintHelperEx reads its settings files from.</summary>
    Private Shared Function AppDataFile(ByVal name As String) As String
        ' Backslashes in the returned folder path become forward slashes so the file calls work on
        ' Unix paths, as LogText also does.
        Return (ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False) & name).Replace("\", "/")
    End Function

    ''' <summary>The Word stand-in's PrintOut line for the file (WordStandIn.txt in the temp folder).</summary>
    Private Shared Function WordLineFor(ByVal file As String) As String
        ' WordStandIn.txt in the temp folder gathers lines from every run, so LastOrDefault picks
        ' the newest one for this file.
        Dim log As String = Path.Combine(Path.GetTempPath(), "WordStandIn.txt")
        If Not IO.File.Exists(log) Then Return Nothing
        ' Matching "File=" plus path plus ";" stops a path from matching a longer path that starts
        ' with it.
        Return IO.File.ReadAllLines(log).LastOrDefault(Function(l) l.Contains("File=" & file & ";"))
    End Function

    ''' <summary>
    ''' PageSettings.xml as XmlSerializer writes a PageSettings (only the members read here; Mono's
    ''' serializer cannot write one for a CUPS queue, see NOTES.md).
    ''' </summary>
    Private Shared Function PageSettingsXml(ByVal landscape As Boolean, ByVal left As Integer, ByVal right As Integer,
                                            ByVal top As Integer, ByVal bottom As Integer, ByVal printer As String,
                                            ByVal copies As Integer, ByVal collate As Boolean, ByVal fromPage As Integer,
                                            ByVal toPage As Integer) As String
        ' Booleans are written in lower case.
        Dim b As Func(Of Boolean, String) = Function(v) If(v, "true", "false")
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
            "<PageSettings xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & vbLf &
            "  <Landscape>" & b(landscape) & "</Landscape>" & vbLf &
            "  <Margins><Left>" & left & "</Left><Right>" & right & "</Right><Top>" & top & "</Top><Bottom>" & bottom & "</Bottom></Margins>" & vbLf &
            "  <PrinterSettings>" & vbLf &
            "    <Collate>" & b(collate) & "</Collate>" & vbLf &
            "    <Copies>" & copies & "</Copies>" & vbLf &
            "    <FromPage>" & fromPage & "</FromPage>" & vbLf &
            "    <PrintRange>SomePages</PrintRange>" & vbLf &
            "    <PrinterName>" & printer & "</PrinterName>" & vbLf &
            "    <ToPage>" & toPage & "</ToPage>" & vbLf &
            "  </PrinterSettings>" & vbLf &
            "</PageSettings>" & vbLf
    End Function

    ''' <summary>A one-page PDF whose text is the given lines (Helvetica, real text, no image).</summary>
    Private Shared Sub MakeTextPdf(ByVal pdf As String, ByVal ParamArray lines() As String)
        ' This sets an 18-point font, starts at (72, 720) and sets the line spacing to 24 pt. Each
        ' ' operator below then moves down one line before showing its string.
        Dim content As New StringBuilder("BT /F1 18 Tf 72 720 Td 24 TL")
        For Each line As String In lines
            ' Backslashes are escaped first, so the backslashes added for parentheses are not
            ' doubled.
            content.Append(" (" & line.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")
        Next
        content.Append(" ET")
        ' Object numbers are list positions plus one (1 catalog, 2 pages, 3 font, 4 page, 5
        ' content), and the references must agree with the numbering in WritePdf. The content is
        ' ASCII, so its character count is the stream's byte length.
        Dim objects As New List(Of String) From {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [4 0 R] /Count 1 >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 3 0 R >> >> /Contents 5 0 R >>",
            "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content.ToString() & vbLf & "endstream"}
        WritePdf(pdf, objects)
    End Sub

    ''' <summary>A white image with the text in large black letters.</summary>
    Private Shared Function TextImage(ByVal width As Integer, ByVal height As Integer, ByVal text As String) As Bitmap
        Dim bmp As New Bitmap(width, height, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Using f As New Font(FontFamily.GenericSansSerif, 40, FontStyle.Bold, GraphicsUnit.Pixel)
                ' The text is drawn 20 px from the left and at height \ 3 from the top, for
                ' example 300 \ 3 = 100 px.
                g.DrawString(text, f, Brushes.Black, 20, height \ 3)
            End Using
        End Using
        ' The caller owns the bitmap and must dispose it, as the Using block in the OCR test does.
        Return bmp
    End Function

    ''' <summary>The size of every frame of a TIFF, read with System.Drawing.</summary>
    Private Shared Function TiffFrameSizes(ByVal tif As String) As List(Of Size)
        Dim sizes As New List(Of Size)
        ' Decoding from an in-memory copy of the bytes means the TIFF file is not held open by the
        ' image.
        Using img As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(tif)))
            Dim count As Integer = img.GetFrameCount(FrameDimension.Page)
            For i As Integer = 0 To count - 1
                ' Selecting a frame makes Width and Height report that frame's size.
                img.SelectActiveFrame(FrameDimension.Page, i)
                sizes.Add(New Size(img.Width, img.Height))
            Next
        End Using
        Return sizes
    End Function

    ''' <summary>What tesseract reads on a TIFF page (to see that the page shows the PDF's text).</summary>
    Private Shared Function PageText(ByVal tif As String) As String
        ' The "stdout" argument makes tesseract print the text instead of writing it to a file.
        Return RunTool("tesseract", """" & tif & """ stdout")
    End Function

    Private Shared Function CountOf(ByVal text As String, ByVal part As String) As Integer
        Dim n As Integer = 0
        ' The search is ordinal and resumes after each match, so matches do not overlap: "aa"
        ' occurs twice in "aaaa".
        Dim at As Integer = text.IndexOf(part, StringComparison.Ordinal)
        While at >= 0
            n += 1
            at = text.IndexOf(part, at + part.Length, StringComparison.Ordinal)
        End While
        Return n
    End Function
End Class
