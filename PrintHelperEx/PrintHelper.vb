' Runs as a command-line helper that loads one XML request, named by the first argument, into
' module-level fields and then performs one job. The job is PDF-to-TIFF conversion, keyword search
' by text extraction or OCR, or printing through an HTML, PDF or image form chosen by file
' extension. Main fills the shared fields (profile, section, print style, file name) first, and
' the helpers read them afterwards, so Main must run before the other members do useful work.
' Progress and results go to the registry through SaveSetting under the profile and section. All
' messages, errors included, go to CLog. The request file is deleted after a successful job unless
' it is the fixed printerrequest.xml.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.Codec
Imports Atalasoft.Ocr
Imports ElnetoShared

Module PrintHelper
    ''' <summary>
    ''' Passed to the PDFOne document constructor in ExtractPDFFormText.
    ''' </summary>
    Public Const m_licensePDFOne As String = "YOUR-PDFONE-LICENSE-KEY"
    Public Const m_licenseDocumentStudio As String = "YOUR-DOCUMENTSTUDIO-LICENSE-KEY"
    ''' <summary>
    ''' Taken from the request's PrintStyle element. "Convert" and "PerformOCR" select a
    ''' non-printing job in Main, "ProImagePrint" selects the image form's ProPrintImage path, and
    ''' "Adobe" makes StartPrinting hide the reader window; any other value prints by extension.
    ''' </summary>
    Public m_printStyle As String
    ''' <summary>
    ''' Registry application name used by every GetSetting/SaveSetting here except in
    ''' ConvertToTiffEx. Main fills it from the CurrentProfile value, and it stays empty when that
    ''' value is absent.
    ''' </summary>
    Public m_appTitle As String
    ''' <summary>
    ''' Registry section, also used as the prefix of error titles; it comes from the request's
    ''' Section element.
    ''' </summary>
    Public m_section As String
    Public m_friendlyName As String
    ''' <summary>
    ''' Path of the document to process, taken from FileToPrint after any CDATA wrapper text is
    ''' stripped.
    ''' </summary>
    Public m_fileName As String
    Public m_PDF_DPI As String
    ''' <summary>
    ''' Starts empty so it has a defined value before Main reads the Password element.
    ''' </summary>
    Public m_password As String = String.Empty

    ''' <summary>
    ''' Declared WithEvents so ocrEngine_DocumentProgress is attached whenever ConvertToText assigns
    ''' a new engine; it is Nothing outside an OCR run.
    ''' </summary>
    Private WithEvents m_ocrEngine As OcrEngine

    ''' <summary>
    ''' Win32 ShowWindow command that hides a window.
    ''' </summary>
    Private Const SW_HIDE As Short = 0
    Private Const WM_CLOSE As Integer = &H10
    ''' <summary>
    ''' ANSI FindWindow. A Nothing class name matches any class, so only the exact window title
    ''' decides the match, and a result of 0 means no window was found.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer

    ''' <summary>
    ''' Hides the PDF form before and after its initialization so the job runs without a visible
    ''' window. The result is whatever InitializePrintingPDFs returns for m_fileName; under Resume
    ''' Next an error leaves it False.
    ''' </summary>
    Public Function Initialize(ByVal myFrmPrintPDF As frmPrintPDF) As Boolean
        On Error Resume Next
        myFrmPrintPDF.Visible = False
        Initialize = myFrmPrintPDF.InitializePrintingPDFs(m_fileName)
        myFrmPrintPDF.Hide()
    End Function

    ''' <summary>
    ''' Must follow Initialize on the same form. Under Resume Next a failing step is skipped, so the
    ''' return value reflects only StartPrintingPDFs.
    ''' </summary>
    Public Function StartPrinting(ByVal myFrmPrintPDF As frmPrintPDF) As Boolean
        On Error Resume Next
        Dim strClass As String
        Dim strTitle As String
        Dim iWnd As Integer

        StartPrinting = myFrmPrintPDF.StartPrintingPDFs()
        ' Only for the external reader style. It looks up the first window title and, only if no
        ' window has it, the second, hiding whichever is found; titles must match exactly.
        If m_printStyle = "Adobe" Then
            'Find and hide Adobe Reader if it was started
            strClass = Nothing
            strTitle = "Adobe Reader"
            iWnd = FindWindow(strClass, strTitle)
            ' A nonzero handle converts to True, so any found window is hidden.
            If iWnd Then
                ShowWindow(iWnd, SW_HIDE)
            Else
                strTitle = "Adobe Acrobat Professional"
                iWnd = FindWindow(strClass, strTitle)
                If iWnd Then
                    ShowWindow(iWnd, SW_HIDE)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Last of the three calls. It has no error handler, so an error raised by FinishPrintingPDFs
    ''' passes up to Main's ExitProc.
    ''' </summary>
    Public Function FinishPrinting(ByVal myFrmPrintPDF As frmPrintPDF) As Boolean
        FinishPrinting = myFrmPrintPDF.FinishPrintingPDFs()
    End Function
    ''' <summary>
    ''' Expects the request XML path as the first command-line argument; a missing argument raises
    ''' an error that lands in ExitProc.
    ''' </summary>
    Public Sub Main()
        On Error GoTo ExitProc
        Dim filename As String
        ' lineNumber is a stage checkpoint, not a source line. It is raised before each stage so
        ' the error message names the last stage reached; for example, 18 means the failure came
        ' while reading FileToPrint.
        Dim lineNumber As Integer = 2
        ' The current profile becomes the registry application name for every later setting
        ' written through m_appTitle.
        m_appTitle = GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "")
        m_section = ""
        m_friendlyName = ""
        m_fileName = ""
        lineNumber = 4
        filename = My.Application.CommandLineArgs(0)
        WriteToLog("Main", "Loading request at " & filename)
        lineNumber = 6
        Dim xmlDoc As XmlDocument = New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the
        ' request.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(filename)
        Dim xmlNL As XmlNodeList
        lineNumber = 8
        ' Every element read this way must be present. An absent tag gives an empty list, Item(0)
        ' is then Nothing, and reading InnerText raises an error that goes to ExitProc with the
        ' current checkpoint.
        xmlNL = xmlDoc.GetElementsByTagName("Section")
        If Not xmlNL Is Nothing Then
            m_section = xmlNL.Item(0).InnerText
        End If
        xmlNL = Nothing
        lineNumber = 10
        xmlNL = xmlDoc.GetElementsByTagName("FriendlyName")
        If Not xmlNL Is Nothing Then
            m_friendlyName = xmlNL.Item(0).InnerText
        End If
        xmlNL = Nothing
        lineNumber = 12
        xmlNL = xmlDoc.GetElementsByTagName("PrintStyle")
        If Not xmlNL Is Nothing Then
            m_printStyle = xmlNL.Item(0).InnerText
        End If
        xmlNL = Nothing
        lineNumber = 14
        xmlNL = xmlDoc.GetElementsByTagName("PDF_DPI")
        If Not xmlNL Is Nothing Then
            m_PDF_DPI = xmlNL.Item(0).InnerText
        End If
        xmlNL = Nothing
        lineNumber = 16
        xmlNL = xmlDoc.GetElementsByTagName("Password")
        If Not xmlNL Is Nothing Then
            m_password = xmlNL.Item(0).InnerText
        End If
        xmlNL = Nothing
        lineNumber = 18
        xmlNL = xmlDoc.GetElementsByTagName("FileToPrint")
        If Not xmlNL Is Nothing Then
            m_fileName = xmlNL.Item(0).InnerText
            ' Strips CDATA wrapper text kept in the value. For "CDATA[C:\a.pdf]" (15 characters),
            ' Mid$ from position 7 for 8 characters gives "C:\a.pdf", dropping the six-character
            ' prefix and the closing bracket.
            If Left$(m_fileName, 5) Like "CDATA" Then
                m_fileName = Mid$(m_fileName, 7, Len(m_fileName) - 7)
            End If
        End If
        xmlNL = Nothing
        lineNumber = 20
        ' The print style selects the job; only the final branch prints.
        If m_printStyle = "Convert" Then
            lineNumber = 22
            WriteToLog("Main", "Starting conversion job")
            ' The TIFF name is recorded in the registry by ConvertToTiffEx, so the return value is
            ' not needed here.
            ConvertToTiffEx(m_fileName)
            WriteToLog("Main", "Ending conversion job")
        ElseIf m_printStyle = "PerformOCR" Then
            lineNumber = 24
            ' Resets progress to 0 so whoever reads OCRProgress sees a new job start;
            ' ConvertToText writes 100 when it is done.
            SaveSetting(m_appTitle, m_section, "OCRProgress", 0)
            WriteToLog("Main", "Starting OCR job on " & m_fileName)
            Dim myItemEntryId As String = ""
            Dim myKeywordList As String = ""
            lineNumber = 26
            xmlNL = xmlDoc.GetElementsByTagName("ItemEntryId")
            If Not xmlNL Is Nothing Then
                myItemEntryId = xmlNL.Item(0).InnerText & ""
            End If
            xmlNL = Nothing
            lineNumber = 28
            xmlNL = xmlDoc.GetElementsByTagName("KeywordList")
            If Not xmlNL Is Nothing Then
                myKeywordList = xmlNL.Item(0).InnerText & ""
                ' Same CDATA stripping as for FileToPrint.
                If Left$(myKeywordList, 5) Like "CDATA" Then
                    myKeywordList = Mid$(myKeywordList, 7, Len(myKeywordList) - 7)
                End If
            End If
            xmlNL = Nothing
            lineNumber = 30
            ' Results reach other processes through the keyword file and the OCRProgress setting,
            ' not through the returned path.
            ConvertToText(m_fileName, myItemEntryId, myKeywordList)
            WriteToLog("Main", "Ending OCR job")
        Else
            lineNumber = 32
            Dim ext As String
            ' The extension is compared in upper case. A name with no extension yields "" and
            ' falls to the image branch.
            ext = Path.GetExtension(m_fileName)
            Select Case ext.ToUpper
            Case ".HTM", ".HTML", ".XML", ".MHT", ".MHTML"
                WriteToLog("Main", "Initializing HTML print job")
                Dim myFrmPrintHTML As New frmPrintHTML
                myFrmPrintHTML.PrintIt()
                myFrmPrintHTML = Nothing
                WriteToLog("Main", "Finishing HTML print job")
            Case ".PDF"
                ' Initialize, StartPrinting and FinishPrinting must run in this order on the one
                ' form, which is then disposed.
                Dim myFrmPrintPDF As New frmPrintPDF
                WriteToLog("Main", "Initializing print job")
                Initialize(myFrmPrintPDF)
                WriteToLog("Main", "Starting print job")
                StartPrinting(myFrmPrintPDF)
                WriteToLog("Main", "Finishing print job")
                FinishPrinting(myFrmPrintPDF)
                myFrmPrintPDF.Dispose()
                myFrmPrintPDF = Nothing
            Case Else
                ' Every other extension is treated as an image. ProImagePrint selects
                ' ProPrintImage; any other style selects StartPrintingImages.
                Dim myFrmPrintIMAGE As New frmPrintIMAGE
                If m_printStyle = "ProImagePrint" Then
                    myFrmPrintIMAGE.ProPrintImage(m_fileName)
                Else
                    myFrmPrintIMAGE.StartPrintingImages(m_fileName)
                End If
                myFrmPrintIMAGE = Nothing
            End Select
        End If
        xmlDoc = Nothing
        ' The name is lowered before comparing, so the fixed request file is kept in any letter
        ' case. An error jumps to ExitProc before this point, so a failed request file is never
        ' deleted.
        If Path.GetFileName(filename).ToLower <> "printerrequest.xml" Then
            If File.Exists(filename) Then
                File.Delete(filename)
                WriteToLog("PrintHelper.Main", "Deleted file " & filename)
            End If
        End If
        Exit Sub

ExitProc:
        ' The report carries the checkpoint and section and is passed to CLog through
        ' YSUtil_MsgBox.
        Dim myMsg As String = "Error occurred at line " & lineNumber & ".  Reason: " & Err.Description
        YSUtil_MsgBox(myMsg, MsgBoxStyle.OkOnly, "PrintHelper.Main (" & m_section & ")")
    End Sub

    ''' <summary>
    ''' Writes one entry under source PrintHelperEx with the final flag False; the function name
    ''' fills the second slot.
    ''' </summary>
    Public Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        Dim myLog As New CLog
        myLog.SaveMessage("PrintHelperEx", functionName, msg, False)
        myLog = Nothing
    End Sub

    ''' <summary>
    ''' Sends the message to CLog with the title in the function-name slot and the final flag True,
    ''' which is what distinguishes it from a WriteToLog entry.
    ''' </summary>
    Public Sub YSUtil_MsgBox(ByRef msg As String, ByRef buttons As MsgBoxStyle, ByRef title As String)
        Dim myLog As New CLog
        myLog.SaveMessage("PrintHelperEx", title, msg, True)
        myLog = Nothing
    End Sub

    ''' <summary>
    ''' Returns the AppDataFolder setting, or a folder under My Documents. Callers append a file
    ''' name directly, so a stored value needs a trailing separator, as the default has.
    ''' </summary>
    Public Function YSUtil_GetAppDataFolder() As String

        Dim sAppDataFolder As String = GetSetting(m_appTitle, "ElnetoSoftware", "AppDataFolder", "")
        If sAppDataFolder = "" Then
            sAppDataFolder = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Elneto Software\"
        End If
        YSUtil_GetAppDataFolder = sAppDataFolder

    End Function

    ''' <summary>
    ''' Loads saved page settings by deserializing XML from the app-data folder plus PrinterXML. If
    ''' that file does not exist, a fresh default PageSettings is returned, not Nothing. Nothing
    ''' comes back only after an error, and the reader is closed first.
    ''' </summary>
    Public Function FetchPageSettings(ByVal PrinterXML As String) As PageSettings
        On Error GoTo ExitProc
        Dim lineNumber As Integer = 2
        FetchPageSettings = Nothing
        Dim tempPageSettings As PageSettings = Nothing
        Dim srIn As StreamReader = Nothing
        lineNumber = 4
        tempPageSettings = New PageSettings
        ' The serializer is built from the PageSettings type, so the file must hold a serialized
        ' PageSettings; TryCast yields Nothing for a different type.
        Dim mySerializer As New XmlSerializer(tempPageSettings.GetType)
        Dim chooseDevFile As String = YSUtil_GetAppDataFolder() & PrinterXML
        If My.Computer.FileSystem.FileExists(chooseDevFile) Then
            srIn = New StreamReader(chooseDevFile)
            tempPageSettings = TryCast(mySerializer.Deserialize(srIn), PageSettings)
            srIn.Close()
        End If
        ' Return leaves before ExitProc, so the label's code runs only after an error.
        Return tempPageSettings
ExitProc:
        Dim myMsg As String = "Error occurred at line " & lineNumber & ".  Reason: " & Err.Description
        YSUtil_MsgBox(myMsg, MsgBoxStyle.OkCancel, m_section & ".FetchPageSettings")
        If Not srIn Is Nothing Then srIn.Close()
        Return FetchPageSettings
    End Function

    ''' <summary>
    ''' Prefers the PrinterSettings inside the saved page settings. Without them it builds defaults
    ''' from the section's Collate and NumberOfCopies values (False and 1 when unset); for example,
    ''' NumberOfCopies "3" gives Copies 3. Nothing is returned only after an error.
    ''' </summary>
    Public Function FetchPrinterSettings(ByVal PrinterXML As String) As PrinterSettings
        On Error GoTo ExitProc
        Dim lineNumber As Integer = 2
        FetchPrinterSettings = Nothing
        Dim tempPageSettings As PageSettings
        Dim devSettings As PrinterSettings = Nothing
        lineNumber = 4
        tempPageSettings = FetchPageSettings(PrinterXML)
        lineNumber = 6
        If Not tempPageSettings Is Nothing Then
            devSettings = tempPageSettings.PrinterSettings
        End If
        If devSettings Is Nothing Then
            devSettings = New PrinterSettings
            ' GetSetting returns a string, so "True" or "False" converts implicitly; any other
            ' text raises an error that goes to ExitProc.
            devSettings.Collate = GetSetting(m_appTitle, m_section, "Collate", False)
            devSettings.Copies = CInt(GetSetting(m_appTitle, m_section, "NumberOfCopies", 1))
        End If
        Return devSettings
ExitProc:
        Dim myMsg As String = "Error occurred at line " & lineNumber & ".  Reason: " & Err.Description
        YSUtil_MsgBox(myMsg, MsgBoxStyle.OkCancel, m_section & ".FetchPrinterSettings")
        Return FetchPrinterSettings
    End Function

    ''' <summary>
    ''' Opens the input through the registered decoders and saves every image as its own numbered,
    ''' JPEG-compressed TIFF. It then saves the workspace under the base .tif name and records that
    ''' name as SavedTIFFilename, or "Error" on failure.
    ''' </summary>
    Private Function ConvertToTiffEx(ByVal myTempPDFFullPath As String) As String
        On Error GoTo ExitProc
        Dim strProfile As String
        ConvertToTiffEx = ""
        ' Uses its own profile lookup rather than m_appTitle, with a non-empty default, so the
        ' result key is written even when no profile is set.
        strProfile = GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "ElnetoSoftware - Outlook")
        Dim lineNumber As Integer = 2
        Dim idx As Integer
        Dim page As AtalaImage
        Dim newFile As String
        Dim encoder As TiffEncoder
        Dim newFileName As String
        Dim myWorkspace As Workspace
        Dim numOfImages As Integer

        ' PDF pages are rasterized at 300 DPI. Adding the decoder to RegisteredDecoders lets
        ' Workspace.Open read PDFs.
        Dim mypdfdecoder As New Atalasoft.Imaging.Codec.Pdf.PdfDecoder()
        mypdfdecoder.Resolution = 300
        Atalasoft.Imaging.Codec.RegisteredDecoders.Decoders.Add(mypdfdecoder)
        lineNumber = 4
        WriteToLog("ConvertToTiffEx", "Working on: " & myTempPDFFullPath)
        myWorkspace = New Workspace
        myWorkspace.Open(myTempPDFFullPath)
        numOfImages = myWorkspace.Images.Count
        WriteToLog("ConvertToTiffEx", "Number of images: " & numOfImages)
        lineNumber = 8
        ' For example, C:\t\doc.pdf gives the base name C:\t\doc.tif and the pages C:\t\doc-1.tif,
        ' C:\t\doc-2.tif and so on.
        newFileName = Path.ChangeExtension(myTempPDFFullPath, ".tif")
        encoder = New TiffEncoder()
        encoder.Compression = TiffCompression.JpegCompression
        encoder.JpegQuality = 100
        lineNumber = 6
        For idx = 0 To myWorkspace.Images.Count - 1
            page = myWorkspace.Images(idx)
            ' Sets each page's resolution to 100 DPI when the path ends in "GIF" or "gif", and 300
            ' otherwise; a mixed-case ending such as "Gif" gets 300.
            If myTempPDFFullPath.EndsWith("GIF") Or myTempPDFFullPath.EndsWith("gif") Then
                page.Resolution = New Dpi(100, 100, ResolutionUnit.DotsPerInch)
            Else
                page.Resolution = New Dpi(300, 300, ResolutionUnit.DotsPerInch)
            End If
            newFile = newFileName.Replace(".tif", "-" & CStr(idx + 1) & ".tif")
            page.Save(newFile, encoder, Nothing)
            WriteToLog("ConvertToTiffEx", "Saving image " & newFile)
            page = Nothing
        Next
        lineNumber = 10
        myWorkspace.Save(newFileName, encoder)
        myWorkspace.Dispose()
        myWorkspace = Nothing
        lineNumber = 12
        mypdfdecoder.Dispose()
        mypdfdecoder = Nothing
        ConvertToTiffEx = newFileName
        ' Registry key from which the TIFF name can be read back after this process ends.
        SaveSetting(strProfile, m_section, "SavedTIFFilename", newFileName)
        Exit Function
ExitProc:
        Dim myMsg As String = "Error occurred at line " & lineNumber & ".  Reason: " & Err.Description
        YSUtil_MsgBox(myMsg, MsgBoxStyle.OkCancel, m_section & ".PrintHelperEx.ConvertToTiffEx")
        ' Clears the error so the function returns normally, with the "" set at the start.
        Err.Clear()
        SaveSetting(strProfile, m_section, "SavedTIFFilename", "Error")
    End Function

    ''' <summary>
    ''' Searches the document's text for keywords and, on a hit, writes a keyword file named after
    ''' itemEntryId, returning its path or "". PDFs are tried by direct text extraction first. OCR
    ''' runs only when that returns "", which also happens when no keyword matched, the file already
    ''' existed or extraction failed. The input file is deleted once the Try block completes, and
    ''' OCRProgress is set to 100 in every case.
    ''' </summary>
    Private Function ConvertToText(ByVal myTempFullPath As String, ByVal itemEntryId As String, ByVal keywordList As String) As String
        Dim myKeywordFile As String = ""
        Try
            Dim pdfdecoder As Atalasoft.Imaging.Codec.Pdf.PdfDecoder = Nothing
            WriteToLog("ConvertToText", "Working on " & myTempFullPath)
            pdfdecoder = New Atalasoft.Imaging.Codec.Pdf.PdfDecoder()
            ' Decoder at 200 DPI for rasterizing PDF pages for OCR.
            pdfdecoder.Resolution = 200
            Atalasoft.Imaging.Codec.RegisteredDecoders.Decoders.Add(pdfdecoder)
            WriteToLog("ConvertToText", "Added PDF Decoder")
            Dim lineNumber As Integer = 4

            Dim keyword As String
            Dim position As Integer
            Dim keywords As String()
            Dim idx As Integer
            Dim outputFilename As String
            Dim resampleCommand As Atalasoft.Imaging.ImageProcessing.ResampleColormappedToRgbCommand
            Dim allText As String
            Dim t As System.IO.StreamReader
            Dim kwFileName As String
            Dim fsKeyword As System.IO.StreamWriter
            Dim sharpenCommand As Atalasoft.Imaging.ImageProcessing.Filters.UnsharpMaskCommand
            Dim blurCommand As Atalasoft.Imaging.ImageProcessing.Filters.BlurGaussianCommand
            Dim page As AtalaImage
            Dim myWorkspace As Workspace = Nothing
            Dim numOfImages As Integer
            Dim myTextFilename As String
            Dim smoothingWanted As Boolean
            Dim tempExtractTextFile As String = ""
            outputFilename = myTempFullPath
            ' Only paths ending in ".PDF" or ".pdf" get text extraction; all other inputs go
            ' straight to OCR.
            If myTempFullPath.EndsWith(".PDF") Or myTempFullPath.EndsWith(".pdf") Then
                lineNumber = 6
                tempExtractTextFile = ExtractPDFText(myTempFullPath, itemEntryId, keywordList)
            End If
            WriteToLog("ConvertToText", "ExtractedTextFile: " & tempExtractTextFile)
            If tempExtractTextFile = "" Then
                lineNumber = 1610
                myWorkspace = New Workspace()
                lineNumber = 1620
                myWorkspace.Open(myTempFullPath)
                lineNumber = 1630
                numOfImages = myWorkspace.Images.Count
                lineNumber = 1640
                WriteToLog("ConvertToText", "Number of images found: " & numOfImages)
                ' With no images, nothing is OCRed and only the input file is deleted.
                If numOfImages > 0 Then
                    lineNumber = 18
                    WriteToLog("ConvertToText", "OCRResources: " & My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & "OCRResources")
                    ' The engine reads its data from an OCRResources folder next to the
                    ' executable; Initialize must run before Translate.
                    m_ocrEngine = New Atalasoft.Ocr.Tesseract.Tesseract3Engine(My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & "OCRResources")
                    lineNumber = 20
                    m_ocrEngine.Initialize()

                    Dim translator As String = "text/plain"
                    ' --------------------------------------------------------
                    ' Prepare each page to improve the OCR result: narrow pages are
                    ' resampled to a larger size and then smoothed with a Gaussian blur
                    ' and sharpened with an unsharp mask; very wide pages are scaled down.
                    lineNumber = 22
                    For idx = 0 To myWorkspace.Images.Count - 1 Step 1
                        ' get the current image from our workspace using an indexer
                        page = myWorkspace.Images(idx)
                        ' Workspace commands act on Workspace.Image, so the page is made current
                        ' before it is processed.
                        myWorkspace.Image = page
                        lineNumber = 24
                        ' flag to check if we need to smooth out the image
                        smoothingWanted = False

                        page.Resolution = New Dpi(300, 300, ResolutionUnit.DotsPerInch)
                        ' Widths are in pixels. Below 1000 the width is tripled (800 becomes 2400)
                        ' and the page is later smoothed and sharpened; above 2000 it is halved
                        ' (3000 becomes 1500) with no smoothing. Widths from 1000 to 2000 are left
                        ' as they are.
                        If page.Width < 1000 Then
                            ' resize the image using resampling
                            resampleCommand = New Atalasoft.Imaging.ImageProcessing.ResampleColormappedToRgbCommand(myWorkspace.Image.Size.Width * 3, Atalasoft.Imaging.ImageProcessing.ResampleMethod.BiLinear)
                            resampleCommand.ApplyToAnyPixelFormat = True ' ensure command applies to all pixel formats
                            myWorkspace.ApplyCommand(resampleCommand)
                            ' set flag so that the image is smoothed and sharpened below
                            smoothingWanted = True
                        ElseIf page.Width > 2000 Then
                            resampleCommand = New Atalasoft.Imaging.ImageProcessing.ResampleColormappedToRgbCommand(myWorkspace.Image.Size.Width / 2, Atalasoft.Imaging.ImageProcessing.ResampleMethod.BiLinear)
                            resampleCommand.ApplyToAnyPixelFormat = True ' ensure command applies to all pixel formats
                            myWorkspace.ApplyCommand(resampleCommand)
                        End If

                        ' now use our gauss and sharpen filters to smooth out the image's rough
                        ' edges to give it better clarity and also apply sharpen
                        ' to make the image crisp and clear for OCR 
                        If smoothingWanted Then
                            lineNumber = 66
                            ' Gaussian blur of 1.9 followed by an unsharp mask, applied only to
                            ' pages that were enlarged.
                            blurCommand = New Atalasoft.Imaging.ImageProcessing.Filters.BlurGaussianCommand(1.9)
                            myWorkspace.ApplyCommand(blurCommand)
                            If Err.Number = 0 Then
                                lineNumber = 68
                                sharpenCommand = New Atalasoft.Imaging.ImageProcessing.Filters.UnsharpMaskCommand(0, 6.0, 2.5)
                                myWorkspace.ApplyCommand(sharpenCommand)
                            End If
                        End If
                        page = Nothing
                    Next
                    lineNumber = 70
                    ' The processed workspace is written to "<input>-AfterImageProcessing.tif"
                    ' (for example, doc.pdf-AfterImageProcessing.tif). OCR reads this file, and it
                    ' is deleted afterwards.
                    outputFilename = outputFilename & "-AfterImageProcessing.tif"
                    Dim tiffEncoder As TiffEncoder = New TiffEncoder()
                    tiffEncoder.Compression = TiffCompression.JpegCompression
                    lineNumber = 72
                    myWorkspace.Save(outputFilename, tiffEncoder)
                    WriteToLog("ConvertToText", "Raw image: " & outputFilename)
                    myWorkspace.Dispose()
                    myWorkspace = Nothing
                    lineNumber = 74
                    ' The OCR text goes to the input path with a .txt extension; for example,
                    ' doc.pdf gives doc.txt.
                    myTextFilename = Path.ChangeExtension(myTempFullPath, ".txt")

                    Dim myFilename As String = Path.GetFileName(myTempFullPath)
                    lineNumber = 76
                    Dim istream As FileSystemImageSource
                    istream = New FileSystemImageSource(outputFilename, True)
                    lineNumber = 78
                    ' Translate writes plain text to myTextFilename, which is then read back whole
                    ' for the keyword search.
                    m_ocrEngine.Translate(istream, translator, myTextFilename)
                    lineNumber = 80
                    t = New System.IO.StreamReader(myTextFilename)
                    allText = t.ReadToEnd
                    WriteToLog("ConvertToText", "OCR Engine returned text: " & allText)
                    t.Close()
                    t.Dispose()
                    t = Nothing
                    Dim sep As String() = {"::"}
                    lineNumber = 82
                    ' Keywords are split on "::" with empty entries dropped, then trimmed;
                    ' "invoice:: total ::::x" gives invoice, total and x. An empty list produces
                    ' no iterations, so no file is written.
                    keywords = keywordList.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                    For idx = keywords.GetLowerBound(0) To keywords.GetUpperBound(0)
                        lineNumber = 84
                        keyword = Trim(keywords(idx))
                        lineNumber = 86
                        ' With Text comparison InStr ignores case and returns a 1-based position,
                        ' or 0 when the keyword is absent.
                        position = InStr(allText, keyword, CompareMethod.Text)
                        If position Then
                            lineNumber = 88
                            kwFileName = CYSUtil.YSUtil_GetUserTempFolder(False) & itemEntryId & ".txt"
                            ' The first matching keyword whose file does not yet exist is written,
                            ' and the loop stops. If the file already exists, the loop moves on,
                            ' so an existing file is never overwritten and its path is not
                            ' returned.
                            If My.Computer.FileSystem.FileExists(kwFileName) Then
                                WriteToLog("ConvertToText", "Keyword file already exists: " & kwFileName)
                            Else
                                lineNumber = 90
                                ' The file holds two lines: the input file's name and the matched
                                ' keyword.
                                fsKeyword = New StreamWriter(kwFileName, True)
                                fsKeyword.WriteLine(myFilename)
                                fsKeyword.WriteLine(keyword)
                                fsKeyword.Flush()
                                fsKeyword.Close()
                                fsKeyword.Dispose()
                                fsKeyword = Nothing
                                WriteToLog("ConvertToText", "Writing keyword file: " & kwFileName)
                                myKeywordFile = kwFileName
                                Exit For
                            End If
                        End If
                    Next
                    WriteToLog("ConvertToText", "OCR Engine cleaning up")
                    lineNumber = 92
                    ' Disposing and clearing the engine ends its progress events for this run.
                    m_ocrEngine.Dispose()
                    m_ocrEngine = Nothing
                    istream.Dispose()
                    istream = Nothing
                    If Not pdfdecoder Is Nothing Then
                        pdfdecoder.Dispose()
                    End If
                    pdfdecoder = Nothing
                    ' Removes the intermediate TIFF; the .txt output is left in place.
                    MyDeleteFile(outputFilename)
                End If
            End If
            ' Deletes the input document whenever the Try block gets this far, whether or not a
            ' keyword matched.
            MyDeleteFile(myTempFullPath)
        Catch ex As Exception

            ' Errors are only logged. Execution then continues to write OCRProgress 100 and
            ' returns any keyword file path already set.
            Dim errMsg As String = "Error occurred: " & ex.Message & vbCrLf
            If Not ex.InnerException Is Nothing Then
                errMsg = errMsg & "Inner Exception: " & ex.InnerException.Message & vbCrLf
            End If
            errMsg = errMsg & "Source: " & ex.Source & vbCrLf
            WriteToLog("ConvertToText", errMsg)
            For Each dataObj As Object In ex.Data
                WriteToLog("ConvertToText", "Typename(dataObj): " & TypeName(dataObj))
            Next
            WriteToLog("ConvertToText", "StackTrace: " & ex.StackTrace)
        End Try
        ' Progress events cap at 99, so this line alone writes 100, marking completion only after
        ' the keyword work.
        SaveSetting(m_appTitle, m_section, "OCRProgress", 100)
        Return myKeywordFile
    End Function

    ''' <summary>
    ''' Reads all of a PDF's text through the text extraction reader and applies the same "::"
    ''' keyword rules and keyword file format as ConvertToText. It returns the written file's path,
    ''' or "" when nothing was written. On error it reports and returns the path found so far,
    ''' usually "", which makes ConvertToText fall back to OCR.
    ''' </summary>
    Private Function ExtractPDFText(ByVal myTempFullPath As String, ByVal itemEntryId As String, ByVal keywordList As String) As String
        On Error GoTo ExitProc
        Dim sep As String() = {"::"}
        Dim keyword As String
        Dim filename As String
        Dim idx As Integer
        Dim keywords As String()
        Dim keywordTextFileName As String
        Dim keywordFileStream As System.IO.StreamWriter
        Dim lineNumber As Integer = 2
        Dim myTextStream As System.IO.FileStream = Nothing
        Dim myOutputText As String
        Dim myPdfTextDoc As Atalasoft.Pdf.TextExtract.PdfTextDocument
        Dim myPdfTextReader As Atalasoft.Pdf.TextExtract.PdfTextReader
        Dim position As Integer
        Dim myKeywordFile As String = ""
        WriteToLog("ExtractPDFText", "Analyzing text in " & myTempFullPath)
        ' Opened read-only; the stream is closed on both the normal and the error exit.
        myTextStream = New FileStream(myTempFullPath, FileMode.Open, FileAccess.Read)
        myPdfTextDoc = New Atalasoft.Pdf.TextExtract.PdfTextDocument(myTextStream)
        myPdfTextReader = myPdfTextDoc.GetPdfTextReader()
        myOutputText = myPdfTextReader.ReadToEnd()
        WriteToLog("ExtractPDFText", "Text to analyze: " & myOutputText)
        lineNumber = 16

        filename = Path.GetFileName(myTempFullPath)
        keywords = keywordList.Split(sep, StringSplitOptions.RemoveEmptyEntries)
        For idx = keywords.GetLowerBound(0) To keywords.GetUpperBound(0)
            lineNumber = 18
            keyword = Trim(keywords(idx))
            lineNumber = 20
            ' Case-insensitive search; a nonzero position counts as a match.
            position = InStr(myOutputText, keyword, CompareMethod.Text)
            If position Then
                lineNumber = 22
                keywordTextFileName = CYSUtil.YSUtil_GetUserTempFolder(False) & itemEntryId & ".txt"

                If My.Computer.FileSystem.FileExists(keywordTextFileName) Then
                    WriteToLog("ExtractPDFText", "Keyword file already exists: " & keywordTextFileName)
                Else
                    lineNumber = 24
                    keywordFileStream = New StreamWriter(keywordTextFileName, True)
                    keywordFileStream.WriteLine(filename)
                    keywordFileStream.WriteLine(keyword)
                    keywordFileStream.Flush()
                    keywordFileStream.Close()
                    keywordFileStream.Dispose()
                    keywordFileStream = Nothing
                    WriteToLog("ExtractPDFText", "Writing keyword file: " & keywordTextFileName)
                    myKeywordFile = keywordTextFileName
                    Exit For
                End If
            End If
        Next
        WriteToLog("ExtractPDFText", "Cleaning up")
        lineNumber = 26
        ' Closes the reader, then the document, then the underlying stream.
        myPdfTextReader.Close()
        myPdfTextReader.Dispose()
        myPdfTextDoc.Dispose()
        myTextStream.Close()
        myTextStream.Dispose()
        myPdfTextReader = Nothing
        myPdfTextDoc = Nothing
        myTextStream = Nothing
        Return myKeywordFile
ExitProc:
        Dim errMsg As String = "Error occurred at line " & lineNumber & ".  Reason: " & Err.Description
        YSUtil_MsgBox(errMsg, MsgBoxStyle.OkCancel, m_section & ".PrintHelperEx.ExtractPDFText")
        If Not myTextStream Is Nothing Then myTextStream.Close()
        Err.Clear()
        Return myKeywordFile
    End Function

    ''' <summary>
    ''' Loads the PDF with the PDFOne library, using the license constant, and logs the name and
    ''' value of each text form field that GetAllFormFields returns. A failed Load is reported and
    ''' execution continues to the field query; errors raised there or later go to the outer Catch.
    ''' </summary>
    Private Function ExtractPDFFormText(ByVal myTempFullPath As String, ByVal itemEntryId As String, ByVal keywordList As String) As String
        Dim myFormText As String = ""
        Try
            Dim myPDFDocument As Gnostice.PDFOne.PDFDocument = New Gnostice.PDFOne.PDFDocument(m_licensePDFOne)
            Dim myInputStream As System.IO.FileStream = New System.IO.FileStream(myTempFullPath, IO.FileMode.Open, IO.FileAccess.Read)
            Try
                myPDFDocument.Load(myInputStream)
                WriteToLog("ExtractPDFFormText", "Document loaded: " & myTempFullPath)
            Catch ex As Exception
                Dim errMsg As String = "Error occurred.  Reason: " & ex.Message
                YSUtil_MsgBox(errMsg, MsgBoxStyle.OkCancel, m_section & ".PrintHelperEx.ExtractPDFFormText")
                errMsg = "Error handled, continuing..."
                YSUtil_MsgBox(errMsg, MsgBoxStyle.OkCancel, m_section & ".PrintHelperEx.ExtractPDFFormText")
            End Try
            Dim pdfFormList As ArrayList = myPDFDocument.GetAllFormFields(1, Gnostice.PDFOne.PDFFormFieldType.TextField)
            Dim myFormField As Gnostice.PDFOne.PDFFormTextField
            Dim counter As Integer
            For counter = 0 To pdfFormList.Count - 1
                myFormField = pdfFormList.Item(counter)
                WriteToLog("ExtractPDFFormText", "Form Data " & myFormField.FieldName & ": " & myFormField.FieldValue)
            Next

            myPDFDocument.Close()
            myPDFDocument.Dispose()
            myPDFDocument = Nothing
            myInputStream.Close()
        Catch ex As Exception
            Dim errMsg As String = "Error occurred.  Reason: " & ex.Message
            YSUtil_MsgBox(errMsg, MsgBoxStyle.OkCancel, m_section & ".PrintHelperEx.ExtractPDFFormText")
        End Try
        Return myFormText
    End Function

    ''' <summary>
    ''' Deletes the file if it exists, ignoring errors, and logs when the file is still present
    ''' afterwards, for example because it is locked.
    ''' </summary>
    Private Function MyDeleteFile(ByVal myFileName As String) As Boolean
        On Error Resume Next
        If My.Computer.FileSystem.FileExists(myFileName) Then
            My.Computer.FileSystem.DeleteFile(myFileName)
            Err.Clear()
            If My.Computer.FileSystem.FileExists(myFileName) Then
                WriteToLog("MyDeleteFile", "Failed to remove " & myFileName)
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies the engine's progress into the OCRProgress registry value whenever the engine marks
    ''' it valid. A value of 100 is stored as 99, so readers see 100 only after ConvertToText
    ''' finishes its keyword work.
    ''' </summary>
    Private Sub ocrEngine_DocumentProgress(ByVal sender As Object, ByVal e As Atalasoft.Ocr.OcrDocumentProgressEventArgs) Handles m_ocrEngine.DocumentProgress
        WriteToLog("DocumentProgress", "OCRProgress: " & e.Progress & "; ProgressIsValid: " & e.ProgressIsValid & "; Stage: " & e.Stage.ToString)
        If e.ProgressIsValid Then
            If e.Progress = 100 Then
                SaveSetting(m_appTitle, m_section, "OCRProgress", CStr(99))
            Else
                SaveSetting(m_appTitle, m_section, "OCRProgress", CStr(e.Progress))
            End If
        End If
    End Sub
End Module
