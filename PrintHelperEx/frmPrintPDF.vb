' Prints PDF files from a hidden form through one of two rendering libraries chosen from saved
' settings. Gnostice PDFOne's PDFPrinter loads and prints the document itself and raises its own
' page events. Atalasoft's WorkspaceViewer and ImagePrintDocument decode the pages into images and
' print those. Callers go through InitializePrintingPDFs, then StartPrintingPDFs, then
' FinishPrintingPDFs; the first picks the route from m_printStyle, m_section and a stored method
' setting, and the Atalasoft and AutoPrintPro routes finish printing inside it. The fields
' m_pdfPrinter, m_workspaceViewer, m_imagePrintDocument and m_currentPage carry state from setup
' into the print event handlers, which choose landscape or portrait per page and release objects
' when a job ends. A further group of methods prints through the system's associated PDF
' application by shell calls and then closes that application.
Imports System.Drawing.Printing
Imports Gnostice.PDFOne.PDFPrinter
Imports Gnostice.PDFOne
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.WinControls
Imports ElnetoShared
Imports ElnetoRegistration

Partial Friend Class frmPrintPDF
	Inherits System.Windows.Forms.Form

#Region "Class Constants"
	''' <summary>
	''' WM_CLOSE is the window message sent by AdobeFinishPrintingPDFs. The SE_ERR_ and
	''' ERROR_BAD_FORMAT values below are failure codes from ShellExecute, where any result of 32 or
	''' less is a failure, and GetFileError turns them into text.
	''' </summary>
	Private Const WM_CLOSE As Integer = &H10
	Private Const SE_ERR_FNF As Short = 2
	Private Const SE_ERR_PNF As Short = 3
	Private Const SE_ERR_ACCESSDENIED As Short = 5
	Private Const SE_ERR_OOM As Short = 8
	Private Const SE_ERR_DLLNOTFOUND As Short = 32
	Private Const SE_ERR_SHARE As Short = 26
	Private Const SE_ERR_ASSOCINCOMPLETE As Short = 27
	Private Const SE_ERR_DDETIMEOUT As Short = 28
	Private Const SE_ERR_DDEFAIL As Short = 29
	Private Const SE_ERR_DDEBUSY As Short = 30
	Private Const SE_ERR_NOASSOC As Short = 31
	Private Const ERROR_BAD_FORMAT As Short = 11
#End Region

#Region "Windows API Functions"
	''' <summary>
	''' Sleep lets PauseFor wait in half-second steps. The other declarations bind to the ANSI ("A")
	''' Windows entry points, so their strings are passed as ANSI text and window handles as
	''' Integer.
	''' </summary>
	Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
	Private Declare Function FindExecutable Lib "shell32.dll"  Alias "FindExecutableA"(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer
	Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
	Private Declare Function SendMessage Lib "user32"  Alias "SendMessageA"(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
	Private Declare Function FindWindow Lib "user32"  Alias "FindWindowA"(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

#End Region
#Region "Global Variables"
	''' <summary>
	''' Set only in InitializePrintingPDFs and read by StartPrintingPDFs and FinishPrintingPDFs, so
	''' initialization must run first. "Gnostice" selects PDFPrinter and any other stored value
	''' selects Atalasoft.
	''' </summary>
	Private m_PDFBuiltInMethod As String
	''' <summary>
	''' Declared WithEvents so that the BeforePrintPage and AfterPrintPage handlers below run for
	''' every job this printer prints.
	''' </summary>
	Private WithEvents m_pdfPrinter As PDFPrinter.PDFPrinter
	''' <summary>
	''' Holds the decoded page images between setup and the QueryPageSettings handler. The EndPrint
	''' handler disposes it together with m_imagePrintDocument.
	''' </summary>
	Private m_workspaceViewer As WorkspaceViewer
	Private WithEvents m_imagePrintDocument As ImagePrintDocument
	''' <summary>
	''' Zero-based index into m_workspaceViewer.Images, advanced by one in QueryPageSettings for
	''' each printed page.
	''' </summary>
	Private m_currentPage As Integer

	''' <summary>
	''' Filled only by AdobeInitializePrintingPDFs: a buffer for the associated executable's path
	''' and the command-line switches. m_closeAcrobat tells AdobeFinishPrintingPDFs to close the
	''' reader afterwards.
	''' </summary>
	Private m_acroPath, m_printOptions As String
	Private m_closeAcrobat As Boolean
#End Region

	''' <summary>
	''' Picks the printing route and returns that route's result. For example, BuiltIn with the
	''' stored method "Gnostice" in section AutoPrintPro prints at once through
	''' GnosticeAutoPrintProPrintingPDFs. Any style other than BuiltIn goes to the Atalasoft
	''' methods, which also print at once. A raised error shows a message and leaves the result
	''' False.
	''' </summary>
	Public Function InitializePrintingPDFs(ByRef pdfPathName As String) As Boolean
        On Error GoTo PROC_ERR

        If (m_printStyle = "BuiltIn") Then
            ' The method choice is read from the shared application settings section, not from
            ' m_section, and defaults to "Gnostice" when nothing is stored.
            m_PDFBuiltInMethod = GetSetting(appName:="ElnetoSoftware", section:="ElnetoSoftware", _
                                                    Key:="PDFBuiltInMethod", _
                                                    Default:="Gnostice")
            If m_PDFBuiltInMethod = "Gnostice" Then
                If m_section = "AutoPrintPro" Then
                    InitializePrintingPDFs = GnosticeAutoPrintProPrintingPDFs(pdfPathName)
                Else
                    InitializePrintingPDFs = GnosticeInitializePrintingPDFs(pdfPathName)
                End If
            Else
                If m_section = "AutoPrintPro" Then
                    InitializePrintingPDFs = AtalasoftProPrintPDF(pdfPathName)
                Else
                    InitializePrintingPDFs = AtalasoftPrintPDF(pdfPathName)
                End If
            End If
        Else 'print style is Acrobat
            If m_section = "AutoPrintPro" Then
                InitializePrintingPDFs = AtalasoftProPrintPDF(pdfPathName)
            Else
                InitializePrintingPDFs = AtalasoftPrintPDF(pdfPathName)
            End If
        End If
PROC_EXIT:
        Exit Function

PROC_ERR:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly, m_section & ".InitializePrintingPDFs")
        Resume PROC_EXIT
    End Function
	''' <summary>
	''' With the Gnostice method, printing happens here through GnosticeStartPrintingPDFs on the
	''' document held in m_pdfPrinter. The Atalasoft method has already printed during
	''' initialization, so it only reports True, and a style other than BuiltIn returns the default
	''' False.
	''' </summary>
	Public Function StartPrintingPDFs() As Boolean
		On Error GoTo PROC_ERR

		If m_printStyle = "BuiltIn" Then
			If m_PDFBuiltInMethod = "Gnostice" Then
				StartPrintingPDFs = GnosticeStartPrintingPDFs
				Exit Function
			Else
				StartPrintingPDFs = True
				Exit Function
			End If
		Else
			Exit Function
		End If
PROC_EXIT:
		Exit Function
PROC_ERR:
		YSUtil_MsgBox("Error " & Err.Number & " occurred.  Reason: " & Err.Description, vbOKOnly, m_section & ".StartPrintingPDFs")
		Resume PROC_EXIT
	End Function
	''' <summary>
	''' Closes this form in every case. For a BuiltIn method other than Gnostice the result stays at
	''' the default False, the same as for a style other than BuiltIn.
	''' </summary>
	Public Function FinishPrintingPDFs() As Boolean

		If m_printStyle = "BuiltIn" Then
			If m_PDFBuiltInMethod = "Gnostice" Then
				FinishPrintingPDFs = GnosticeFinishPrintingPDFs
			Else
				'do nothing
			End If
		Else
			FinishPrintingPDFs = False
		End If
		Me.Close()
	End Function

	Private Sub Form_Initialize()
		Me.Visible = False
	End Sub
	''' <summary>
	''' The form only hosts printing objects and event handlers, so Load, Activated and Shown each
	''' hide it and keep it off the taskbar.
	''' </summary>
	Private Sub frmPrintPDF_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		ShowInTaskbar = False
		Me.Visible = False
	End Sub
	Private Sub frmPrintPDF_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		Me.Visible = False
	End Sub
	Private Sub frmPrintPDF_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		ShowInTaskbar = False
		Me.Visible = False
	End Sub

    'Print to the specified printer using the Atalasoft set of decoders
    Public Function AtalasoftPrintPDF(ByVal strPath As String) As Boolean
        On Error GoTo PROC_ERR

        ' iLineNumb is a progress marker quoted in the error message, not a source line number.
        ' Its value shows the last step reached before a failure.
        Dim iLineNumb As Integer = 2
        AtalasoftPrintPDF = False
        iLineNumb = 3
        Dim thePageSettings As PageSettings = FetchPageSettings("PageSettings.xml")
        iLineNumb = 4
        ' A new decoder renders at 200 DPI only when m_PDF_DPI is exactly "200"; any other text,
        ' such as "150", gives 300 DPI.
        Dim thePDFdecoder As New Atalasoft.Imaging.Codec.Pdf.PdfDecoder
        WriteToLog("AtalasoftPrintPDF", "Default resolution: " & thePDFdecoder.Resolution.ToString)
        If m_PDF_DPI = "200" Then
            thePDFdecoder.Resolution = 200
        Else
            thePDFdecoder.Resolution = 300
        End If
        WriteToLog("AtalasoftPrintPDF", "New Default resolution: " & thePDFdecoder.Resolution.ToString)

        ' Registering the decoder lets WorkspaceViewer.Open below decode the PDF at the resolution
        ' just set.
        Atalasoft.Imaging.Codec.RegisteredDecoders.Decoders.Add(thePDFdecoder)

        m_workspaceViewer = New WorkspaceViewer
        m_workspaceViewer.Open(strPath)

        iLineNumb = 6
        m_imagePrintDocument = New ImagePrintDocument(m_workspaceViewer.Images)

        ' StandardPrintController prints without the progress dialog that the default controller
        ' shows, which keeps the job invisible like the form.
        m_imagePrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController

        m_imagePrintDocument.Center = True
        m_imagePrintDocument.DocumentName = m_section & ": " & System.IO.Path.GetFileName(strPath)
        ' OriginAtMargins False draws from the page corner. Together with the margins cleared
        ' below, this gives the library the whole page to center and scale on.
        m_imagePrintDocument.OriginAtMargins = False
        m_imagePrintDocument.ScaleMode = FetchAtalasoftPageScaleType()

        'Need to clear margins otherwise Atalasoft's AutoCenter and AutoRotate are unpredictable.
        thePageSettings.Margins.Top = 0
        thePageSettings.Margins.Right = 0
        thePageSettings.Margins.Left = 0
        thePageSettings.Margins.Bottom = 0
        m_imagePrintDocument.DefaultPageSettings = thePageSettings
        ' Printer settings come from the same PageSettings.xml file as the page settings, so page
        ' size and printer choice stay consistent.
        m_imagePrintDocument.PrinterSettings = FetchPrinterSettings("PageSettings.xml")
        iLineNumb = 7
        m_imagePrintDocument.SetImagesFromImageCollection(m_workspaceViewer.Images)

        iLineNumb = 8
        ' During Print, QueryPageSettings reads images from index 0 upward, and EndPrint disposes
        ' the print document and the viewer.
        m_currentPage = 0
        Call m_imagePrintDocument.Print()

        WriteToLog("AtalasoftPrintPDF", "Successfully completed submission of PDF print job")
        AtalasoftPrintPDF = True

AtalasoftPrintPDFExit:
        Exit Function

' On any error the message names the last marker reached, both objects are dropped, and the
' function returns the False set at its start.
PROC_ERR:
        YSUtil_MsgBox("Error occurred at line " & iLineNumb & ". Reason: " & Err.Description, vbOKCancel, m_section & ".AtalasoftPrintPDF")
        m_imagePrintDocument = Nothing
        m_workspaceViewer = Nothing
        GoTo AtalasoftPrintPDFExit
    End Function

    'Print to the specified printer using the Atalasoft set of decoders
    Public Function AtalasoftProPrintPDF(ByVal strPath As String) As Boolean
        On Error GoTo PROC_ERR

        Dim iLineNumb As Integer = 2
        AtalasoftProPrintPDF = False
        ' Pro settings are stored per printer. The configured printer name is turned into a valid
        ' file name, so a printer called Office Laser reads "PageSettings - Office Laser.xml".
        Dim settingsPrinterName As String = GetSetting(appName:=m_appTitle, section:=m_section, Key:="SettingsPrinterName", Default:="")
        iLineNumb = 3
        Dim thePageSettings As PageSettings = FetchPageSettings("PageSettings - " & CYSUtil.YSUtil_MakeValidFileName(settingsPrinterName) & ".xml")
        Dim thePrinterSettings As PrinterSettings = FetchPrinterSettings("PageSettings - " & CYSUtil.YSUtil_MakeValidFileName(settingsPrinterName) & ".xml")
        iLineNumb = 4
        Dim thePDFdecoder As New Atalasoft.Imaging.Codec.Pdf.PdfDecoder
        WriteToLog("AtalasoftPrintPDF", "Default resolution: " & thePDFdecoder.Resolution.ToString)
        ' Unlike AtalasoftPrintPDF, the resolution here is fixed at 300 DPI whatever m_PDF_DPI
        ' holds.
        thePDFdecoder.Resolution = 300
        WriteToLog("AtalasoftPrintPDF", "New Default resolution: " & thePDFdecoder.Resolution.ToString)

        Atalasoft.Imaging.Codec.RegisteredDecoders.Decoders.Add(thePDFdecoder)

        m_workspaceViewer = New WorkspaceViewer()

        ' The decrypted password is placed on the registered decoder before Open, so that an
        ' encrypted PDF can be decoded when the viewer opens it.
        If (m_password <> "") Then
            'decrypt password
            Dim myCEncryption As New ElnetoRegistration.CEncryption()
            thePDFdecoder.Password = myCEncryption.Decrypt(m_password)
            myCEncryption = Nothing
        End If

        m_workspaceViewer.Open(strPath)

        iLineNumb = 6
        m_imagePrintDocument = New ImagePrintDocument(m_workspaceViewer.Images)

        m_imagePrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController

        ' Centering comes from PDFAutoCenterWanted, which defaults to False. OriginAtMargins True
        ' draws relative to the saved margins, which are kept here rather than cleared as in
        ' AtalasoftPrintPDF.
        m_imagePrintDocument.Center = CBool(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFAutoCenterWanted", _
                                                Default:=CStr(False)))
        m_imagePrintDocument.DocumentName = m_section & ": " & System.IO.Path.GetFileName(strPath)
        m_imagePrintDocument.OriginAtMargins = True
        m_imagePrintDocument.ScaleMode = FetchAtalasoftPageScaleType()

        m_imagePrintDocument.DefaultPageSettings = thePageSettings
        m_imagePrintDocument.PrinterSettings = thePrinterSettings

        ' A From/To range applies only when PDFPageTypes is AllPages and both bounds are nonzero.
        ' From 3 and To 5 gives SomePages 3–5, while From 3 with To 0, or any even or odd
        ' selection, prints all remaining pages.
        Dim iPDFPageTypes As Integer = CInt(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageTypes", _
                                        Default:=PrintSubRange.AllPages))
        Dim iPDFPageFrom As Integer = CInt(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageFrom", _
                                        Default:=0))
        Dim iPDFPageTo As Integer = CInt(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageTo", _
                                        Default:=0))
        If iPDFPageTypes = PrintSubRange.AllPages Then
            If iPDFPageFrom <> 0 And iPDFPageTo <> 0 Then
                m_imagePrintDocument.PrinterSettings.FromPage = iPDFPageFrom
                m_imagePrintDocument.PrinterSettings.ToPage = iPDFPageTo
                m_imagePrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.SomePages
                WriteToLog("ProPrintPDF", "Limiting page range to " & iPDFPageFrom & " - " & iPDFPageTo)
            Else
                m_imagePrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
            End If
        Else
            m_imagePrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
        End If

        iLineNumb = 7
        If iPDFPageTypes = PrintSubRange.EvenPagesOnly Then
            Dim iCurrentPage As Integer = 0
            Dim iLastPage As Integer = m_workspaceViewer.Images.Count - 1
            ' Each RemoveAt shifts the later images down by one, so advancing the index by one
            ' skips the image that moved into the freed slot. For even pages, five images starting
            ' at index 0 lose the first, third and fifth; for odd pages, the loop below, starting
            ' at index 1, removes the second and fourth.
            Do While iCurrentPage <= iLastPage
                m_workspaceViewer.Images.RemoveAt(iCurrentPage)
                WriteToLog("AtalasoftPrintPDF", "RemoveAt Image: " & iCurrentPage.ToString)
                iLastPage = iLastPage - 1
                iCurrentPage = iCurrentPage + 1
            Loop
        End If
        If iPDFPageTypes = PrintSubRange.OddPagesOnly Then
            Dim iCurrentPage As Integer = 1
            Dim iLastPage As Integer = m_workspaceViewer.Images.Count - 1
            Do While iCurrentPage <= iLastPage
                m_workspaceViewer.Images.RemoveAt(iCurrentPage)
                WriteToLog("AtalasoftPrintPDF", "RemoveAt Image: " & iCurrentPage.ToString)
                iLastPage = iLastPage - 1
                iCurrentPage = iCurrentPage + 1
            Loop
        End If
        ' The images are handed over again after trimming, so pages removed by the even/odd loops
        ' are not printed.
        m_imagePrintDocument.SetImagesFromImageCollection(m_workspaceViewer.Images)

        iLineNumb = 8
        ' QueryPageSettings uses m_currentPage as a zero-based index into the viewer's images, one
        ' step per printed page, so it must start at the first printed page before each job.
        m_currentPage = 0
        ' For a range starting at page 3, m_currentPage becomes 2, so the first QueryPageSettings
        ' call reads the third image.
        If m_imagePrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then m_currentPage = iPDFPageFrom - 1
        Call m_imagePrintDocument.Print()

        WriteToLog("AtalasoftPrintPDF", "Successfully completed submission of PDF print job")
        AtalasoftProPrintPDF = True

AtalasoftProPrintPDFExit:
        Exit Function

PROC_ERR:
        YSUtil_MsgBox("Error occurred at line " & iLineNumb & ". Reason: " & Err.Description, vbOKCancel, m_section & ".AtalasoftPrintPDF")
        m_imagePrintDocument = Nothing
        m_workspaceViewer = Nothing
        GoTo AtalasoftProPrintPDFExit
    End Function

	''' <summary>
	''' Maps the profile's ReduceToFit number onto Atalasoft modes: DontScale gives None, ReduceOnly
	''' gives Autofit and Scale gives Center. Any other number keeps Autofit. The profile name comes
	''' from the shared CurrentProfile setting, and ReduceToFit defaults to ReduceOnly.
	''' </summary>
	Private Function FetchAtalasoftPageScaleType() As PrintScaleMode
		On Error GoTo PROC_ERR

		Dim thePrintScaleMode As PrintScaleMode = PrintScaleMode.Autofit
        Dim currentProfile As String = GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "ElnetoSoftware - Outlook")
		Dim iReduceToFit As Integer = CInt(GetSetting(currentProfile, m_section, "ReduceToFit", CStr(PrintScaleType.ReduceOnly)))
		If iReduceToFit = PrintScaleType.DontScale Then
			thePrintScaleMode = PrintScaleMode.None
		ElseIf iReduceToFit = PrintScaleType.ReduceOnly Then
			thePrintScaleMode = PrintScaleMode.Autofit
		ElseIf iReduceToFit = PrintScaleType.Scale Then
			thePrintScaleMode = PrintScaleMode.Center
		End If

		WriteToLog("FetchAtalasoftPageScaleType", "Page scale type: " & FetchPageScaleType.ToString)
		FetchAtalasoftPageScaleType = thePrintScaleMode

PROC_EXIT:
		Exit Function
' On error the function leaves before its result is assigned, so the caller gets PrintScaleMode's
' default value instead of the mapped mode.
PROC_ERR:
		YSUtil_MsgBox("Error " & Err.Number & " occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".FetchAtalasoftPageScaleType")
		Resume PROC_EXIT
	End Function

	''' <summary>
	''' Loads, configures, prints and releases a PDFPrinter in one pass, all driven by this
	''' section's settings. It returns True whether or not the document loaded; only a raised error
	''' leaves it False.
	''' </summary>
	Public Function GnosticeAutoPrintProPrintingPDFs(ByRef pdfPathName As String) As Boolean
		On Error GoTo PROC_ERR

		GnosticeAutoPrintProPrintingPDFs = False
		Dim iPDFPageTypes As Integer
		Dim iPDFPageFrom As Integer
		Dim iPDFPageTo As Integer
		Dim myPDFLicenseKey As String = "YOUR-GNOSTICE-LICENSE-KEY"

        Dim settingsPrinterName As String = GetSetting(appName:=m_appTitle, section:=m_section, Key:="SettingsPrinterName", _
                                                 Default:="")

        m_pdfPrinter = New PDFPrinter.PDFPrinter(myPDFLicenseKey)
		' A stored password is decrypted first and passed with the file so that protected PDFs can
		' be opened.
		If m_password <> "" Then
			'decrypt password before trying to use it
			Dim myCEncryption As New ElnetoRegistration.CEncryption()
			m_pdfPrinter.LoadDocument(pdfPathName, myCEncryption.Decrypt(m_password))
			myCEncryption = Nothing
		Else
			m_pdfPrinter.LoadDocument(pdfPathName)
		End If

		If m_pdfPrinter.PDFLoaded Then
			WriteToLog("ProPrintPDF", "Successfully loaded " & pdfPathName)

			' Centering, rotation, items to render, image color mode, reverse order and sub-range
			' each come from a section setting. The defaults are off, images and text, high color
			' and all pages.
			m_pdfPrinter.AutoCenter = CBool(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFAutoCenterWanted", Default:=CStr(False)))
			m_pdfPrinter.AutoRotate = CBool(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFAutoRotateWanted", Default:=CStr(False)))
			m_pdfPrinter.OffsetHardMargins = False
			m_pdfPrinter.PageScaleType = FetchPageScaleType()
			m_pdfPrinter.Preferences.RenderingSettings.ItemsToRender = CType(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFItemsToRender", Default:=CStr(ItemsToRender.ImagesAndText)), Gnostice.PDFOne.ItemsToRender)
			m_pdfPrinter.Preferences.RenderingSettings.Image.ColorMode = CType(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFImageColorMode", Default:=CStr(Gnostice.PDFOne.ColorMode.HighColor)), Gnostice.PDFOne.ColorMode)
			m_pdfPrinter.ReversePageOrder = CBool(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFReversePageOrderWanted", Default:=CStr(False)))
			' PageSubRange uses the same PDFPageTypes value that is read again below as
			' iPDFPageTypes, cast to the library's sub-range enumeration.
			m_pdfPrinter.PageSubRange = CType(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageTypes", Default:=CStr(PDFPrinter.PrintSubRange.AllPages)), PDFPrinter.PrintSubRange)
			m_pdfPrinter.ShowPrintStatus = False

			WriteToLog("ProPrintPDF", "Using print settings to print file to printer " & settingsPrinterName)

            ' The per-printer file replaces the printer's options only when it yields both page
            ' settings and their printer settings.
            Dim theCurrentPageSettings As PageSettings = FetchPageSettings("PageSettings - " & CYSUtil.YSUtil_MakeValidFileName(settingsPrinterName) & ".xml")
            If Not theCurrentPageSettings Is Nothing Then
                If Not theCurrentPageSettings.PrinterSettings Is Nothing Then
                    m_pdfPrinter.PrintOptions = theCurrentPageSettings.PrinterSettings
                End If
            End If

            Dim myPrinterSettings As PrinterSettings = m_pdfPrinter.PrintOptions
			With myPrinterSettings.DefaultPageSettings
				Dim thePageMargins As Margins = .Margins
				' When PDFOffsetHardMarginsWanted is set, the margins saved in the per-printer
				' file are copied; otherwise all four are set to 0.
				If CBool(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFOffsetHardMarginsWanted", Default:=CStr(False))) Then
                    thePageMargins.Left = theCurrentPageSettings.Margins.Left
                    thePageMargins.Right = theCurrentPageSettings.Margins.Right
                    thePageMargins.Top = theCurrentPageSettings.Margins.Top
                    thePageMargins.Bottom = theCurrentPageSettings.Margins.Bottom
				Else
					thePageMargins.Left = 0
					thePageMargins.Right = 0
					thePageMargins.Top = 0
					thePageMargins.Bottom = 0
				End If
				WriteToLog("ProPrintPDF", "Margins (L,R,T,B): " & thePageMargins.Left & ", " & thePageMargins.Right & ", " & thePageMargins.Top & ", " & thePageMargins.Bottom)
			End With

			iPDFPageTypes = CInt(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageTypes", Default:=PrintSubRange.AllPages))
			iPDFPageFrom = CInt(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageFrom", Default:=0))
			iPDFPageTo = CInt(GetSetting(appName:=m_appTitle, section:=m_section, Key:="PDFPageTo", Default:=0))
			' Both bounds must be nonzero: From 2 and To 4 set SelectedPages to "2-4". A zero in
			' either bound leaves SelectedPages unchanged.
			If iPDFPageFrom <> 0 And iPDFPageTo <> 0 Then
				m_pdfPrinter.SelectedPages = iPDFPageFrom & "-" & iPDFPageTo
				WriteToLog("ProPrintPDF", "Limiting page range to " & m_pdfPrinter.SelectedPages)
			End If
			WriteToLog("ProPrintPDF", "Copies: " & m_pdfPrinter.PrintOptions.Copies)
			WriteToLog("ProPrintPDF", "Submitted print job")
			' The job is named after the section and the input file. CloseDocument(True) follows
			' Print, and the printer is disposed below whether or not the file loaded.
			m_pdfPrinter.Print(m_section & ": " & m_pdfPrinter.InputFileName)
            m_pdfPrinter.CloseDocument(True)
            WriteToLog("ProPrintPDF", "Completed print job")
		End If
		m_pdfPrinter.Dispose()
		m_pdfPrinter = Nothing

		Return True
PROC_EXIT:
		Exit Function

PROC_ERR:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".ProPrintPDF")
		Resume PROC_EXIT
	End Function

	''' <summary>
	''' Loads the PDF into m_pdfPrinter for GnosticeStartPrintingPDFs to print later. If the
	''' document has form fields, they are flattened in a separate PDFDocument, saved to a memory
	''' stream and loaded from there; otherwise the printer loads the file path directly. Returns
	''' True only when PDFLoaded reports success.
	''' </summary>
	Private Function GnosticeInitializePrintingPDFs(ByRef pdfPathName As String) As Boolean
		On Error GoTo PROC_ERR

		GnosticeInitializePrintingPDFs = False
		' The iLineNumb values are step markers for the error message and do not follow the order
		' of the steps.
		Dim iLineNumb As Integer
		Dim myMemoryStream As System.IO.MemoryStream = Nothing
		iLineNumb = 4
		Dim myPDFDocument As New PDFDocument("YOUR-GNOSTICE-LICENSE-KEY")
		iLineNumb = 18
		m_pdfPrinter = New PDFPrinter.PDFPrinter("YOUR-GNOSTICE-LICENSE-KEY")
		iLineNumb = 6
		myPDFDocument.Load(pdfPathName)
		WriteToLog("GnosticeInitializePrintingPDFs", "PDF Load: " & pdfPathName)
		iLineNumb = 8
		If FetchFormFieldsCount(myPDFDocument) > 0 Then
			iLineNumb = 10
            myPDFDocument.FlattenFormFields("-")

			myMemoryStream = New System.IO.MemoryStream
			iLineNumb = 12
			myPDFDocument.Save(myMemoryStream)
			' The stream is rewound to its start, because after Save its position sits at the end
			' and LoadDocument would read nothing.
			myMemoryStream.Position = 0

			iLineNumb = 20
			m_pdfPrinter.LoadDocument(myMemoryStream)
        Else
            iLineNumb = 22
            m_pdfPrinter.LoadDocument(pdfPathName)
        End If
		WriteToLog("GnosticeInitializePrintingPDFs", "PDF name: " & m_pdfPrinter.InputFileName)
		If m_pdfPrinter.PDFLoaded Then
			GnosticeInitializePrintingPDFs = True
			WriteToLog("GnosticeInitializePrintingPDFs", "PDF PDFLoaded: ")
		End If
		iLineNumb = 24
		If (Not myMemoryStream Is Nothing) Then
			myMemoryStream.Close()
			myMemoryStream.Dispose()
			myMemoryStream = Nothing
		End If

		' Only the working PDFDocument is released here; m_pdfPrinter stays loaded for the start
		' step.
		myPDFDocument.Close()
		myPDFDocument.Dispose()
		myPDFDocument = Nothing

PROC_EXIT:
		Exit Function
PROC_ERR:
		YSUtil_MsgBox("Error occurred at line " & iLineNumb & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".GnosticeInitializePrintingPDFs")
		Resume PROC_EXIT
	End Function

	''' <summary>
	''' Returns the number of form fields, or 0 when the library returns no list. On Error Resume
	''' Next lets any failure fall through, and Err.Clear leaves no error state for the caller.
	''' </summary>
	Private Function FetchFormFieldsCount(ByVal myPDFDocument As PDFDocument) As Integer
		On Error Resume Next

		Dim myFormFields As ArrayList = myPDFDocument.GetAllFormFields("-")
		If Not myFormFields Is Nothing Then
			FetchFormFieldsCount = myFormFields.Count
		End If
		WriteToLog("GnosticeInitializePrintingPDFs", "myFormFields.Count: " & myFormFields.Count)
		Err.Clear()
	End Function

	''' <summary>
	''' Prints the document already loaded into m_pdfPrinter, and returns False without printing
	''' when nothing is loaded. Options here are fixed rather than read from settings: hard-margin
	''' offset and auto-rotate on, all pages, normal order and no status window.
	''' </summary>
	Private Function GnosticeStartPrintingPDFs() As Boolean
		On Error GoTo PROC_ERR

		Dim iLineNumb As Integer = 2
		GnosticeStartPrintingPDFs = False

		If m_pdfPrinter.PDFLoaded Then
			iLineNumb = 4
			Dim thePageSettings As PageSettings = FetchPageSettings("PageSettings.xml")

			iLineNumb = 6
            m_pdfPrinter.OffsetHardMargins = True
			iLineNumb = 8
            m_pdfPrinter.PageScaleType = FetchPageScaleType()
            m_pdfPrinter.PageSubRange = PDFPrinter.PrintSubRange.AllPages
            m_pdfPrinter.ReversePageOrder = False
            m_pdfPrinter.ShowPrintStatus = False
            m_pdfPrinter.AutoRotate = True
            WriteToLog("GnosticeStartPrintingPDFs", "AutoRotate: " & m_pdfPrinter.AutoRotate.ToString)

			iLineNumb = 10
			' Printer settings from PageSettings.xml replace the current options only when that
			' file yields them; otherwise the printer's own options are used.
			If Not thePageSettings Is Nothing Then
				If Not thePageSettings.PrinterSettings Is Nothing Then
					WriteToLog("GnosticeStartPrintingPDFs", "Using print settings to print to " & thePageSettings.PrinterSettings.PrinterName)
					m_pdfPrinter.PrintOptions = thePageSettings.PrinterSettings
				End If
			End If

            iLineNumb = 12
            ' The current margins are logged and then set to 0 on the options' default page
            ' settings, after which the local references are released.
            Dim myPrintOptions As PrinterSettings = m_pdfPrinter.PrintOptions
            With myPrintOptions.DefaultPageSettings

                Dim PageMargins As Margins = .Margins
                WriteToLog("GnosticeStartPrintingPDFs", "Margins (L,R,T,B): " & PageMargins.Left & ", " & PageMargins.Right & ", " & PageMargins.Top & ", " & PageMargins.Bottom)
                PageMargins.Left = 0
                PageMargins.Right = 0
                PageMargins.Top = 0
                PageMargins.Bottom = 0
                PageMargins = Nothing
            End With
            myPrintOptions = Nothing

            ' The printer resolution follows m_PDF_DPI the same way as the Atalasoft decoder: 200
            ' only for the exact text "200", otherwise 300.
            If m_PDF_DPI = "200" Then
				WriteToLog("GnosticeStartPrintingPDFs", "Printer Resolution 200 DPI ")
				m_pdfPrinter.PrintOptions.DefaultPageSettings.PrinterResolution.X = 200
				m_pdfPrinter.PrintOptions.DefaultPageSettings.PrinterResolution.Y = 200
			Else
				WriteToLog("GnosticeStartPrintingPDFs", "Printer Resolution 300 DPI ")
				m_pdfPrinter.PrintOptions.DefaultPageSettings.PrinterResolution.X = 300
				m_pdfPrinter.PrintOptions.DefaultPageSettings.PrinterResolution.Y = 300
			End If

            iLineNumb = 20
            WriteToLog("GnosticeStartPrintingPDFs", "PDF loaded: " & m_pdfPrinter.PDFLoaded)
            WriteToLog("GnosticeStartPrintingPDFs", "PDF name: " & m_pdfPrinter.InputFileName)
            iLineNumb = 22
            ' The AfterPrintPage handler closes this form once the last page has printed.
            m_pdfPrinter.Print(m_section & ": " & m_pdfPrinter.InputFileName)
            WriteToLog("GnosticeStartPrintingPDFs", "Submitting print job")
			Return True
		End If

PROC_EXIT:
		Exit Function
PROC_ERR:
		YSUtil_MsgBox("Error occurred at line " & iLineNumb & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".GnosticeStartPrintingPDFs")
		Resume PROC_EXIT
	End Function

    ''' <summary>
    ''' The Gnostice route has nothing left to do at the finish step, so this always reports True.
    ''' </summary>
    Private Function GnosticeFinishPrintingPDFs() As Boolean
        GnosticeFinishPrintingPDFs = True
    End Function

    ''' <summary>
    ''' Uses the same profile lookup as FetchAtalasoftPageScaleType but maps to PDFPrinter's scale
    ''' types, and keeps Scale for unrecognised numbers. Because the error handler resumes at
    ''' PROC_EXIT, which logs and assigns the result, an error still returns the value reached so
    ''' far.
    ''' </summary>
    Private Function FetchPageScaleType() As PDFPrinter.PrintScaleType
        On Error GoTo PROC_ERR

        Dim theReturnScaleType As PDFPrinter.PrintScaleType = PDFPrinter.PrintScaleType.Scale

        Dim currentProfile As String = GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "ElnetoSoftware - Outlook")
        Dim iReduceToFit As Integer = CInt(GetSetting(currentProfile, m_section, "ReduceToFit", CStr(PrintScaleType.ReduceOnly)))

        If iReduceToFit = PrintScaleType.DontScale Then
            theReturnScaleType = PDFPrinter.PrintScaleType.None
        ElseIf iReduceToFit = PrintScaleType.ReduceOnly Then
            theReturnScaleType = PDFPrinter.PrintScaleType.ReduceOnly
        ElseIf iReduceToFit = PrintScaleType.Scale Then
            theReturnScaleType = PDFPrinter.PrintScaleType.Scale
        End If

PROC_EXIT:
        WriteToLog("FetchPageScaleType", "Page scale type: " & theReturnScaleType.ToString)
        FetchPageScaleType = theReturnScaleType
        Exit Function

PROC_ERR:
        YSUtil_MsgBox("Error " & Err.Number & " occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".FetchPageScaleType")
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Sets each page's orientation from its bounds. A page wider than tall, such as 1100 by 850,
    ''' prints landscape; an equal or taller page prints portrait.
    ''' </summary>
    Private Sub m_pdfPrinter_BeforePrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_pdfPrinter.BeforePrintPage
		With e.PageBounds
			If (.Width > .Height) Then
				e.PageSettings.Landscape = True
				WriteToLog("GnosticePrintPDF", "Printing page " & pageNumber & " in Landscape mode")
			Else
				e.PageSettings.Landscape = False
				WriteToLog("GnosticePrintPDF", "Printing page " & pageNumber & " in Portrait mode")
			End If
		End With
	End Sub

	''' <summary>
	''' Closes the hidden form when the page number reaches TotalPageCount, which ends the print
	''' session.
	''' </summary>
	Private Sub m_pdfPrinter_AfterPrintPage(ByVal sender As Object, ByVal pageNumber As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_pdfPrinter.AfterPrintPage
		If (pageNumber = m_pdfPrinter.TotalPageCount) Then
			Me.Close()
		End If
	End Sub

#Region "Adobe Methods"

	''' <summary>
	''' Finds the application associated with the file by having FindExecutable write into a
	''' 128-character buffer filled with spaces. A result of 32 or less means no association, so a
	''' message is shown and False is returned. On success it stores the file name, the command-line
	''' switches and the close flag for the start and finish steps.
	''' </summary>
	Private Function AdobeInitializePrintingPDFs(ByRef pdfPathName As String) As Boolean
		On Error GoTo PROC_ERR

        Dim iLineNumb, iRetVal As Integer
		AdobeInitializePrintingPDFs = False
        Dim settingsPrinterName As String = GetSetting(appName:=m_appTitle, section:=m_section, Key:="SettingsPrinterName", _
                                                Default:="")
        iLineNumb = 2
        m_fileName = pdfPathName

        iLineNumb = 6
        m_acroPath = New String(" ", 128)
        iRetVal = FindExecutable(pdfPathName, vbNullString, m_acroPath)
        If (iRetVal <= 32) Then
            Dim theMessage As String = "Error occurred: Acrobat could not be found on this computer.  Printing with the default mechanism"
            YSUtil_MsgBox(theMessage, MsgBoxStyle.OkOnly, m_section & ".AdobeStartPrintingPDFs")
            Exit Function
        End If

        Dim theCurrentPageSettings As PageSettings = FetchPageSettings("PageSettings.xml")
        settingsPrinterName = theCurrentPageSettings.PrinterSettings.PrinterName

        m_printOptions = " /s /h /o /t "

        m_closeAcrobat = True

        Return True

PROC_EXIT:
        Exit Function

PROC_ERR:
        YSUtil_MsgBox("Error occurred at line " & iLineNumb & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".AdobeInitializePrintingPDFs")
        Resume PROC_EXIT
    End Function

	''' <summary>
	''' Asks the shell to run the associated application's print verb on m_fileName with a hidden
	''' window (show command 0), and writes the switches and printer name to the log. A return of 32
	''' or less is turned into text by GetFileError and shown, but the function still returns True.
	''' </summary>
	Private Function AdobeStartPrintingPDFs() As Boolean
		On Error GoTo PROC_ERR

		Dim iLineNumb As Integer
		Dim iRetVal As Integer
		Dim theMessage As String
		Dim strCmdLine As String
		AdobeStartPrintingPDFs = False

		Dim settingsPrinterName As String = GetSetting(appName:=m_appTitle, section:=m_section, Key:="SettingsPrinterName", _
												Default:="")

		iLineNumb = 2
		strCmdLine = m_printOptions & """" & settingsPrinterName & """"

		WriteToLog("AdobeStartPrintingPDFs", "Cmd: " & strCmdLine)
		iRetVal = ShellExecute(0, "print", m_fileName, "", "", 0)
		If (iRetVal <= 32) Then
			theMessage = "Error occurred.  Reason: " & Me.GetFileError(CShort(iRetVal)) & ControlChars.NewLine & "Operating on file: " & m_fileName
			YSUtil_MsgBox(theMessage, MsgBoxStyle.OkOnly, m_section & ".PrintAttachments")
		End If

		Return True
PROC_EXIT:
		Exit Function

PROC_ERR:
		YSUtil_MsgBox("Error " & Err.Number & " occurred at line " & iLineNumb & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".AdobeStartPrintingPDFs")
		Resume PROC_EXIT
	End Function

	''' <summary>
	''' When m_closeAcrobat is set, finds the reader's top-level window by either of two exact
	''' titles and sends WM_CLOSE to the first one found. If neither window exists, it waits a
	''' second and kills every process named AcroRd32. Resume Next carries on past failures, and the
	''' form is closed in all cases.
	''' </summary>
	Private Function AdobeFinishPrintingPDFs() As Boolean
		On Error Resume Next

		Dim iLineNumb, hWin As Integer
		AdobeFinishPrintingPDFs = False
		Dim result As Integer
		iLineNumb = 2
		If m_closeAcrobat Then
			hWin = FindWindow(Nothing, "Adobe Reader")
			If hWin <> 0 Then
				result = SendMessage(hWin, WM_CLOSE, 0, 0)
				WriteToLog("AdobeFinishPrintPDFs", "Closing Adobe Reader")
			Else
				hWin = FindWindow(Nothing, "Adobe Acrobat Professional")
				If hWin <> 0 Then
					result = SendMessage(hWin, WM_CLOSE, 0, 0)
				Else
					WriteToLog("AdobeFinishPrintPDFs", "Closing Adobe process")
                    Me.PauseFor(1)
                    Me.ForceProcessTermination("AcroRd32")
				End If
			End If
		End If

		AdobeFinishPrintingPDFs = True

AdobeFinishPrintingPDFsExit:
		Me.Close()
		Exit Function
	End Function

	''' <summary>
	''' Waits about iSeconds seconds in 500 ms sleeps and calls DoEvents between them so the form's
	''' messages are still handled. A value of 1 takes about two passes.
	''' </summary>
	Private Sub PauseFor(ByRef iSeconds As Short)
		Dim t0 As Single = CSng(DateAndTime.Timer)
		Do While DateAndTime.Timer - t0 < iSeconds
			Sleep(500)
			System.Windows.Forms.Application.DoEvents()
		Loop
	End Sub

	''' <summary>
	''' Translates a ShellExecute failure code into text; any code not listed, such as 1, gives
	''' "Unknown error".
	''' </summary>
	Private Function GetFileError(ByRef intResult As Short) As String

		Dim strError As String

		Select Case intResult
			Case Is = SE_ERR_FNF
				strError = "File not found"
			Case Is = SE_ERR_PNF
				strError = "Path not found"
			Case Is = SE_ERR_ACCESSDENIED
				strError = "Access Denied"
			Case Is = SE_ERR_OOM
				strError = "Out of memory"
			Case Is = SE_ERR_DLLNOTFOUND
				strError = "DLL not found"
			Case Is = SE_ERR_SHARE
				strError = "A sharing violation occurred"
			Case Is = SE_ERR_ASSOCINCOMPLETE
				strError = "Incomplete or invalid file association"
			Case Is = SE_ERR_DDETIMEOUT
				strError = "DDE Time out"
			Case Is = SE_ERR_DDEFAIL
				strError = "DDE transaction failed"
			Case Is = SE_ERR_DDEBUSY
				strError = "DDE busy"
			Case Is = SE_ERR_NOASSOC
				strError = "No association for file extension"
			Case Is = ERROR_BAD_FORMAT
				strError = "Invalid EXE file or error in EXE image"
			Case Else
				strError = "Unknown error"
		End Select

		GetFileError = strError

	End Function

	''' <summary>
	''' Kills every running process whose name matches processExeName, given without the .exe
	''' extension as GetProcessesByName expects. It returns True even when no process was found, and
	''' an exception from Kill has no handler here, so it passes to the caller.
	''' </summary>
	Public Function ForceProcessTermination(ByRef processExeName As String) As Boolean
		' Declare some variables
		Dim myProcesses() As System.Diagnostics.Process
		Dim myProcess As System.Diagnostics.Process
		Dim i As Integer
		Dim iLow As Integer
		Dim iHigh As Integer

		ForceProcessTermination = False
		' Retrieve details of each process and store in the array
		myProcesses = System.Diagnostics.Process.GetProcessesByName(processExeName)
		If myProcesses.GetLength(0) > 0 Then
			iLow = myProcesses.GetLowerBound(0)
			iHigh = myProcesses.GetUpperBound(0)
            For i = iLow To iHigh
                myProcess = myProcesses(i)
                With myProcess
                    .Kill()

                End With
                myProcess = Nothing
            Next i

		End If

		ForceProcessTermination = True

	End Function

#End Region

#Region "Atalasoft's Dot Image Events"
	''' <summary>
	''' Runs when the Atalasoft job ends and disposes the print document and the viewer. Both fields
	''' are Nothing afterwards, so a new job must create them again.
	''' </summary>
	Private Sub m_imagePrintDocument_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles m_imagePrintDocument.EndPrint
		On Error GoTo PROC_ERR

        WriteToLog("AtalasoftPrintPDF", "Successfully printed PDF print job")
        m_imagePrintDocument.Dispose()
        m_imagePrintDocument = Nothing
        m_workspaceViewer.Dispose()
        m_workspaceViewer = Nothing

PROC_EXIT:
		Exit Sub

PROC_ERR:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkCancel, m_section & ".imagePrintDocument.EndPrint")
		Resume PROC_EXIT
	End Sub

	''' <summary>
	''' Before each page, takes the image at m_currentPage, advances the index and sets the
	''' orientation from the image's pixel size. For example, 2200 by 1700 prints landscape, while
	''' 1700 by 2200 or a square image prints portrait. The logged page number is the advanced,
	''' one-based value, and any error is shown in a message box.
	''' </summary>
	Private Sub m_imagePrintDocument_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles m_imagePrintDocument.QueryPageSettings
		On Error GoTo PROC_ERR
        Dim anImage As Atalasoft.Imaging.AtalaImage = m_workspaceViewer.Images.Item(m_currentPage)
		m_currentPage = m_currentPage + 1
		With anImage.Size
			If (.Width > .Height) Then
				e.PageSettings.Landscape = True
				WriteToLog("AtalasoftPrintPDF", "Printing page " & m_currentPage & " in Landscape mode")
			Else
				e.PageSettings.Landscape = False
				WriteToLog("AtalasoftPrintPDF", "Printing page " & m_currentPage & " in Portrait mode")
			End If
		End With

PROC_EXIT:
		Exit Sub

PROC_ERR:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkCancel, m_section & ".imagePrintDocument.QueryPageSettings")
		Resume PROC_EXIT
End Sub
#End Region

End Class
