Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' JOBS P1-P5: PrintHelperEx started on a request prints PDFs and images on the printer (the
''' CUPS queue PDF); each test reads the PDF that the queue made of the job.
''' </summary>
Public Class PrintTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so UseProfile runs before every test and ahead of
    ''' any setting the test writes.
    ''' </summary>
    Public Sub New()
        UseProfile()
    End Sub

#Region "P1: PDF, built-in method (Gnostice)"
    <Fact>
    Public Sub P1_BuiltInPrintsEveryPage()
        Dim folder As String = NewWorkDir()
        ' The token names the source file and so the printed job, which is how PrintRequest tells
        ' this run's output from older PDFs in the queue folder.
        Dim token As String = NewToken("p1all")
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        ' Three letter-size portrait pages (612 by 792 points, 8.5 by 11 inches); reading "Page 3"
        ' on the third sheet shows the last page really printed, beyond a bare page count.
        MakePdf(pdf, New Size(612, 792), New Size(612, 792), New Size(612, 792))
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, "BuiltIn"), token)
        Assert.Equal(3, PdfPageSizes(printed).Count)
        Dim text As String = OcrPage(printed, 3)
        Assert.Contains("Page 3", text)
    End Sub

    <Fact>
    Public Sub P1_BuiltInFlattensAFilledFormBeforePrinting()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p1form")
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        MakeFormPdf(pdf, "ZEBRA")
        ' A document with form fields is printed from a stream, which has no file name: the job
        ' is named after the section.
        Dim logBefore As Integer = LogText().Length
        ' Adding the token to the section keeps the job name unique, so PrintRequest can still
        ' find it by token.
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, "BuiltIn", section:="Form" & token), token)
        ' Only log text added during this run is checked: the length taken before the request is
        ' the start index, so a 1200-character log leaves everything from index 1200 on.
        Dim log As String = LogText().Substring(logBefore)
        Assert.Contains("myFormFields.Count: 1", log)
        Assert.Equal(1, PdfPageSizes(printed).Count)
        ' OCR finding ZEBRA on the one sheet shows the field's value was drawn onto the printed
        ' page, although the PDF carries only the value and no drawn form.
        Assert.Contains("ZEBRA", OcrPage(printed, 1))
    End Sub
#End Region

#Region "P2: PDF, built-in method, per-printer settings"
    ''' <summary>P2 with BuiltIn, P3 with Basic: the same odd-page removal on both methods.</summary>
    <Theory>
    <InlineData("BuiltIn")>
    <InlineData("Basic")>
    Public Sub P2_P3_AutoPrintProOddPagesOnly(ByVal printStyle As String)
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("odd" & printStyle)
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        MakePdf(pdf, New Size(612, 792), New Size(612, 792), New Size(612, 792))
        ' Writes the printer settings file and the AutoPrintPro section; the test expects
        ' PDFPageTypes 1 with both bounds 0 to keep odd pages with no range limit.
        UsePerPrinterSettings("AutoPrintPro", "PDFPageTypes", "1", "PDFPageFrom", "0", "PDFPageTo", "0")
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, printStyle, section:="AutoPrintPro"), token)
        ' Of three pages, 1 and 3 remain: two sheets, the first reading Page 1 and the second Page
        ' 3.
        Assert.Equal(2, PdfPageSizes(printed).Count)
        Assert.Contains("Page 1", OcrPage(printed, 1))
        Assert.Contains("Page 3", OcrPage(printed, 2))
    End Sub

    <Fact>
    Public Sub P2_PageRange()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p2range")
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        MakePdf(pdf, New Size(612, 792), New Size(612, 792), New Size(612, 792))
        ' From 2 to 3 with PDFPageTypes 0 keeps pages 2 and 3 of 3, so two sheets print and the
        ' first reads Page 2.
        UsePerPrinterSettings("AutoPrintPro", "PDFPageTypes", "0", "PDFPageFrom", "2", "PDFPageTo", "3")
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, "BuiltIn", section:="AutoPrintPro"), token)
        Assert.Equal(2, PdfPageSizes(printed).Count)
        Assert.Contains("Page 2", OcrPage(printed, 1))
    End Sub

    <Fact>
    Public Sub P2_PasswordProtectedPdf()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p2pw")
        Dim plain As String = Path.Combine(folder, "plain.pdf")
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        MakePdf(plain, New Size(612, 792), New Size(612, 792))
        ' Encrypts with a 256-bit key, user password "user" and owner password "owner";
        ' File.Exists fails the test here if the tool did not run, rather than later at print
        ' time.
        RunTool("qpdf", "--encrypt user owner 256 -- """ & plain & """ """ & pdf & """")
        Assert.True(File.Exists(pdf))
        UsePerPrinterSettings("AutoPrintPro", "PDFPageTypes", "0", "PDFPageFrom", "0", "PDFPageTo", "0")
        ' The request carries the password as Base64 of its UTF-8 bytes; two printed pages show
        ' the document was opened with it.
        Dim password As String = Convert.ToBase64String(Encoding.UTF8.GetBytes("user"))
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, "BuiltIn", section:="AutoPrintPro", password:=password), token)
        Assert.Equal(2, PdfPageSizes(printed).Count)
    End Sub
#End Region

#Region "P3: PDF, page-image method"
    <Fact>
    Public Sub P3_BasicPrintsEveryPageLandscapePagesLandscape()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p3basic")
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        ' Page 2 is 792 by 612, landscape; the assertions check that each sheet follows its own
        ' page's orientation rather than the first page's.
        MakePdf(pdf, New Size(612, 792), New Size(792, 612), New Size(612, 792))
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, "Basic", section:="Basic" & token), token)
        Dim sizes As List(Of SizeF) = PdfPageSizes(printed)
        Assert.Equal(3, sizes.Count)
        Assert.True(sizes(0).Width < sizes(0).Height)
        Assert.True(sizes(1).Width > sizes(1).Height)
        Assert.True(sizes(2).Width < sizes(2).Height)
        Assert.Contains("Page 2", OcrPage(printed, 2))
    End Sub

    <Fact>
    Public Sub P3_AutoPrintProPageRange()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p3range")
        Dim pdf As String = Path.Combine(folder, token & ".pdf")
        ' Four pages with only page 2 landscape; the range 2 to 3 yields one landscape and one
        ' portrait page, so the sheet orientation must change within one job.
        MakePdf(pdf, New Size(612, 792), New Size(792, 612), New Size(612, 792), New Size(612, 792))
        UsePerPrinterSettings("AutoPrintPro", "PDFPageTypes", "0", "PDFPageFrom", "2", "PDFPageTo", "3")
        Dim printed As String = PrintRequest(WriteRequest(folder, pdf, "Basic", section:="AutoPrintPro"), token)
        Dim sizes As List(Of SizeF) = PdfPageSizes(printed)
        Assert.Equal(2, sizes.Count)
        Assert.Contains("Page 2", OcrPage(printed, 1))
        Assert.True(sizes(0).Width > sizes(0).Height, "page 2 (landscape) on a landscape sheet")
        Assert.True(sizes(1).Width < sizes(1).Height, "page 3 (portrait) on a portrait sheet")
    End Sub
#End Region

#Region "P4: image"
    <Fact>
    Public Sub P4_TwoFrameTiffPrintsTwoPages()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p4tif")
        ' Two 850 by 1100 frames at 100 dpi, each 8.5 by 11 inches, portrait.
        Dim tif As String = MakeTiff(folder, token, 2)
        ' The image goes through PrintImageRequest because its job name does not carry the token.
        Dim printed As String = PrintImageRequest(folder, tif, "Img" & token)
        Assert.Equal(2, PdfPageSizes(printed).Count)
        Assert.Contains("Frame 2", OcrPage(printed, 2))
    End Sub

    <Fact>
    Public Sub P4_WidePngPrintsLandscape()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p4wide")
        Dim png As String = Path.Combine(folder, token & ".png")
        ' 1100 by 850 pixels at 100 dpi is 11 by 8.5 inches, wider than tall, so the sheet is
        ' expected to be landscape.
        SaveImage(png, 1100, 850, "Wide", ImageFormat.Png)
        Dim sizes As List(Of SizeF) = PdfPageSizes(PrintImageRequest(folder, png, "Img" & token))
        Assert.Equal(1, sizes.Count)
        Assert.True(sizes(0).Width > sizes(0).Height)
    End Sub

    <Fact>
    Public Sub P4_ForcedPortrait()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p4port")
        Dim png As String = Path.Combine(folder, token & ".png")
        SaveImage(png, 1100, 850, "Wide", ImageFormat.Png)
        ' The same wide image with the section's orientation forced to Portrait must come out on a
        ' portrait sheet, overriding the image's shape.
        SetSetting("Img" & token, "UserForcedPageOrientation", "Portrait")
        Dim sizes As List(Of SizeF) = PdfPageSizes(PrintImageRequest(folder, png, "Img" & token))
        Assert.Equal(1, sizes.Count)
        Assert.True(sizes(0).Width < sizes(0).Height)
    End Sub
#End Region

#Region "P5: image, per-printer settings"
    <Fact>
    Public Sub P5_ProImagePrintOddPages()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p5odd")
        Dim tif As String = MakeTiff(folder, token, 3)
        Dim section As String = "ProImg" & token
        ' Image keys of the same per-printer scheme: type 1 is expected to keep frames 1 and 3 of
        ' 3, as with PDF pages.
        UsePerPrinterSettings(section, "ImagePageTypes", "1", "ImagePageFrom", "0", "ImagePageTo", "0")
        ' Unlike the P4 tests, ProImagePrint jobs are looked up by token through PrintRequest.
        Dim printed As String = PrintRequest(WriteRequest(folder, tif, "ProImagePrint", section:=section), token)
        Assert.Equal(2, PdfPageSizes(printed).Count)
        Assert.Contains("Frame 1", OcrPage(printed, 1))
        Assert.Contains("Frame 3", OcrPage(printed, 2))
    End Sub

    <Fact>
    Public Sub P5_ProImagePrintPageRange()
        Dim folder As String = NewWorkDir()
        Dim token As String = NewToken("p5range")
        Dim tif As String = MakeTiff(folder, token, 3)
        Dim section As String = "ProImg" & token
        ' Frames 2 to 3 of 3 print as two sheets, the first showing Frame 2.
        UsePerPrinterSettings(section, "ImagePageTypes", "0", "ImagePageFrom", "2", "ImagePageTo", "3")
        Dim printed As String = PrintRequest(WriteRequest(folder, tif, "ProImagePrint", section:=section), token)
        Assert.Equal(2, PdfPageSizes(printed).Count)
        Assert.Contains("Frame 2", OcrPage(printed, 1))
    End Sub
#End Region

#Region "Helpers"
    Private Shared Function NewToken(ByVal prefix As String) As String
        ' Prefix plus the first 8 of the 32 hex digits of a new GUID, for example p1all followed
        ' by 8 hex digits, 13 characters in all, so each run's files and jobs get distinct names.
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>Runs the request and returns the PDF the queue made of the job named with the token.</summary>
    Private Shared Function PrintRequest(ByVal request As String, ByVal token As String) As String
        ' The queue's PDF is looked up by token after the run; if none is found, the failure
        ' message carries the last 3000 log characters.
        RunPrintHelper(request)
        Dim printed As String = WaitForPrintedPdf(token)
        Assert.True(printed IsNot Nothing, "Nothing was printed for " & token & ". Log: " & LogTail())
        Return printed
    End Function

    ''' <summary>
    ''' frmPrintIMAGE leaves the job name at PrintDocument's "document": the job is found as the
    ''' queue's "document" PDF that is new or rewritten since the run started.
    ''' </summary>
    Private Shared Function PrintImageRequest(ByVal folder As String, ByVal image As String, ByVal section As String) As String
        ' Records each existing document PDF with its write time, so a file the queue rewrites
        ' under the same name counts as new once its time changes.
        Dim before As New Dictionary(Of String, Date)
        If Directory.Exists(PrintedDir) Then
            For Each pdf As String In Directory.GetFiles(PrintedDir, "document*.pdf")
                before(pdf) = File.GetLastWriteTimeUtc(pdf)
            Next
        End If
        RunPrintHelper(WriteRequest(folder, image, "Basic", section:=section))
        ' Polls every 500 ms for up to 90 seconds; a candidate must be new or rewritten and yield
        ' at least one page, otherwise it is checked again on the next pass.
        Dim until As Date = Date.Now.AddSeconds(90)
        Do While Date.Now < until
            If Directory.Exists(PrintedDir) Then
                For Each pdf As String In Directory.GetFiles(PrintedDir, "document*.pdf")
                    Dim fresh As Boolean = Not before.ContainsKey(pdf) OrElse File.GetLastWriteTimeUtc(pdf) <> before(pdf)
                    If fresh AndAlso PdfPageSizes(pdf).Count > 0 Then Return pdf
                Next
            End If
            Threading.Thread.Sleep(500)
        Loop
        ' Reached only after 90 seconds without a fresh PDF; the failing assertion ends the test
        ' with the log tail.
        Assert.True(False, "Nothing was printed for " & image & ". Log: " & LogTail())
        Return Nothing
    End Function

    Private Shared Function LogTail() As String
        Dim log As String = LogText()
        ' Keeps the last 3000 characters: a 5000-character log yields its characters from index
        ' 2000 on, and a shorter log is returned whole.
        Return If(log.Length > 3000, log.Substring(log.Length - 3000), log)
    End Function

    ''' <summary>
    ''' Saves "PageSettings - PDF.xml" (the printer PDF, letter portrait) as frmPrinterPageSetups
    ''' does, names PDF as the section's printer, and sets the given key/value pairs there.
    ''' </summary>
    Private Shared Sub UsePerPrinterSettings(ByVal section As String, ByVal ParamArray keyValues() As String)
        Dim settings As New PageSettings()
        ' The printer is named PDF, the same name the section's SettingsPrinterName is given
        ' below.
        settings.PrinterSettings.PrinterName = "PDF"
        ' Mono reads Duplex 0 from a CUPS queue, which XmlSerializer refuses (NOTES.md).
        settings.PrinterSettings.Duplex = Duplex.Simplex
        settings.Landscape = False
        ' Backslashes become slashes so the path works with / as the separator; CreateDirectory
        ' leaves an existing folder alone.
        Dim folder As String = ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False).Replace("\", "/")
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "PageSettings - PDF.xml")
        Dim serializer As New XmlSerializer(GetType(PageSettings))
        ' False overwrites any earlier file, so every test that calls this starts from the same
        ' printer setup.
        Using writer As New StreamWriter(file, False)
            serializer.Serialize(writer, settings)
        End Using
        SetSetting(section, "SettingsPrinterName", "PDF")
        ' Arguments are read two at a time: six arguments give i = 0, 2, 4, that is three
        ' key/value settings; with the bound Length - 2, an unpaired last key is never read.
        For i As Integer = 0 To keyValues.Length - 2 Step 2
            SetSetting(section, keyValues(i), keyValues(i + 1))
        Next
    End Sub

    ''' <summary>The text tesseract reads on one printed page.</summary>
    Private Shared Function OcrPage(ByVal pdf As String, ByVal page As Integer) As String
        ' A fresh work folder per call keeps renders of different pages apart.
        Dim stem As String = Path.Combine(NewWorkDir(), "ocr")
        ' Renders only the requested page, at 150 dpi in grey; -singlefile drops the page-number
        ' suffix, so the image is always the stem plus .png.
        RunTool("pdftoppm", "-r 150 -gray -png -singlefile -f " & page & " -l " & page & " """ & pdf & """ """ & stem & """")
        ' The stdout argument makes tesseract print the text instead of writing a file, and
        ' RunTool's return value is taken as that text.
        Return RunTool("tesseract", """" & stem & ".png"" stdout")
    End Function

    ''' <summary>An image with a large label, at 100 dpi.</summary>
    Private Shared Sub SaveImage(ByVal file As String, ByVal width As Integer, ByVal height As Integer, ByVal label As String, ByVal format As ImageFormat)
        Using bmp As New Bitmap(width, height, PixelFormat.Format24bppRgb)
            ' 100 dpi ties pixels to inches: 1100 by 850 pixels is 11 by 8.5 inches, which the
            ' orientation tests rely on.
            bmp.SetResolution(100, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' A 60-pixel label drawn at (80, 80) is large enough for OCR to read after
                ' printing.
                Using f As New Font(FontFamily.GenericSansSerif, 60, FontStyle.Regular, GraphicsUnit.Pixel)
                    g.DrawString(label, f, Brushes.Black, 80, 80)
                End Using
                ' The border sits 10 pixels in from each edge: width - 20 and height - 20 leave 10
                ' pixels on the right and bottom too.
                g.DrawRectangle(Pens.Black, 10, 10, width - 20, height - 20)
            End Using
            bmp.Save(file, format)
        End Using
    End Sub

    ''' <summary>A multi-frame TIFF (joined with tiffcp) whose frame N shows "Frame N".</summary>
    Private Shared Function MakeTiff(ByVal folder As String, ByVal token As String, ByVal frames As Integer) As String
        Dim parts As New List(Of String)
        For i As Integer = 1 To frames
            ' Each frame is first saved as its own single-page TIFF; joining them in order 1 to
            ' frames makes frame N the Nth page.
            Dim part As String = Path.Combine(folder, "frame" & i & ".tif")
            SaveImage(part, 850, 1100, "Frame " & i, ImageFormat.Tiff)
            parts.Add("""" & part & """")
        Next
        Dim tif As String = Path.Combine(folder, token & ".tif")
        ' Paths are quoted for the argument line, and the output file comes last after all the
        ' inputs.
        RunTool("tiffcp", String.Join(" ", parts) & " """ & tif & """")
        Assert.True(File.Exists(tif))
        Return tif
    End Function

    ''' <summary>A one-page PDF with a text field CustomerName filled with value (no appearance made).</summary>
    Private Shared Sub MakeFormPdf(ByVal pdf As String, ByVal value As String)
        ' The entries are in object-number order: the references 2 0 R to 5 0 R match the
        ' positions of the Pages, Page, field and font entries, with the catalog first.
        ' NeedAppearances true asks a PDF reader to draw the field from its value.
        Dim objects As New List(Of String) From {
            "<< /Type /Catalog /Pages 2 0 R /AcroForm << /Fields [4 0 R] /NeedAppearances true /DA (/Helv 0 Tf 0 g) /DR << /Font << /Helv 5 0 R >> >> >> >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Annots [4 0 R] /Resources << /Font << /Helv 5 0 R >> >> >>",
            "<< /FT /Tx /T (CustomerName) /V (" & value & ") /DA (/Helv 48 Tf 0 g) /Type /Annot /Subtype /Widget /Rect [72 600 540 680] /P 3 0 R /F 4 >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        WritePdf(pdf, objects)
    End Sub
#End Region
End Class
