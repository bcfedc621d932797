' Prints image files silently from a hidden form, by two separate routes. StartPrintingImages
' opens the file in an imaging viewer and wraps its image collection in a print document. The
' scaling, centring, page and printer settings come from an XML file and profile settings, and
' then the document prints. While it prints, QueryPageSettings picks each page's orientation by
' stepping the shared m_currentPage counter, and EndPrint disposes the document and viewer.
' ProPrintImage instead passes the file to a document printer object configured from the
' application settings for the chosen printer, and either route shows a message box and returns
' False on error.
Imports System.Drawing.Printing
Imports Atalasoft.Imaging.WinControls
Imports Atalasoft.Imaging
Imports ElnetoShared

Friend Class frmPrintIMAGE

    ''' <summary>
    ''' Holds the opened file; its Images collection is both the print source and what
    ''' QueryPageSettings indexes into. It is created for each print and released in EndPrint.
    ''' </summary>
    Private m_workspaceViewer As WorkspaceViewer
    Private WithEvents m_imagePrintDocument As ImagePrintDocument
    ''' <summary>
    ''' Zero-based index of the next image whose page settings will be queried.
    ''' </summary>
    Private m_currentPage As Integer

    ''' <summary>
    ''' The QueryPageSettings and EndPrint handlers run during the Print call, so by the time True
    ''' is returned both fields have normally been set to Nothing.
    ''' </summary>
    Public Function StartPrintingImages(ByVal imagefileName As String) As Boolean

        On Error GoTo ErrorHandler
        Dim ErrCode As Integer = 2

        Dim fitToResize As Boolean
        Dim centerPage As Boolean
        Dim currentProfileName As String

        StartPrintingImages = False
        ErrCode = 4

        Dim printerPageSettings As PageSettings = FetchPageSettings("PageSettings.xml")
        Dim printerSettings As PrinterSettings = FetchPrinterSettings("PageSettings.xml")

        ' The profile name selects which registry application key holds the per-profile print
        ' options read below.
        currentProfileName = GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "ElnetoSoftware - Outlook")

        ' Both default to True when unset.
        fitToResize = CBool(GetSetting(currentProfileName, m_section, "FitToResize", CStr(True)))
        centerPage = CBool(GetSetting(currentProfileName, m_section, "CenterPage", CStr(True)))

        ErrCode = 6
        m_workspaceViewer = New WorkspaceViewer
        m_workspaceViewer.Open(imagefileName)

        m_imagePrintDocument = New ImagePrintDocument(m_workspaceViewer.Images)
        ' StandardPrintController sends pages without the printing status dialog, keeping the job
        ' as invisible as the form.
        m_imagePrintDocument.PrintController = New Printing.StandardPrintController
        m_imagePrintDocument.Center = centerPage
        ' Fit scales each image to the printable area, while None prints it at its own size.
        If fitToResize = True Then
            m_imagePrintDocument.ScaleMode = PrintScaleMode.Fit
        Else
            m_imagePrintDocument.ScaleMode = PrintScaleMode.None
        End If
        m_imagePrintDocument.DefaultPageSettings = printerPageSettings
        m_imagePrintDocument.PrinterSettings = printerSettings

        ErrCode = 7
        m_imagePrintDocument.SetImagesFromImageCollection(m_workspaceViewer.Images)

        ErrCode = 8
        ' Must be reset before Print because QueryPageSettings indexes Images with it. Without the
        ' reset, a second call on the same form would start past the last image.
        m_currentPage = 0
        m_imagePrintDocument.Print()
        WriteToLog("PrintImage", "Successfully printed " & imagefileName)
        Return True

' Disposes whatever was created before the failure. If EndPrint has already run, both fields are
' Nothing and are skipped.
ErrorHandler:
        YSUtil_MsgBox("Error " & Err.Number & " occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, _
                m_section & ".StartPrintingPDFs")
        If Not m_imagePrintDocument Is Nothing Then m_imagePrintDocument.Dispose()
        If Not m_workspaceViewer Is Nothing Then m_workspaceViewer.Dispose()
        Return False

    End Function

    Private Sub Form_Initialize()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' The form only hosts the printing code, so each activation, show and load path hides it and
    ''' keeps it out of the taskbar.
    ''' </summary>
    Private Sub frmPrintIMAGE_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.ShowInTaskbar = False
        Me.Visible = False
    End Sub

    Private Sub frmPrintIMAGE_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Visible = False
    End Sub

    Private Sub frmPrintIMAGE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.ShowInTaskbar = False
        Me.Visible = False
    End Sub

#Region "ImageHandling"

    ''' <summary>
    ''' Raised when the job finishes; it releases the document and viewer and clears the fields that
    ''' StartPrintingImages checks in its error path.
    ''' </summary>
    Private Sub m_imagePrintDocument_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles m_imagePrintDocument.EndPrint
        On Error GoTo ErrorHandler
        WriteToLog("AtalasoftPrintImage", "Successfully printed image print job")

        m_imagePrintDocument.Dispose()
        m_imagePrintDocument = Nothing
        m_workspaceViewer.Dispose()
        m_workspaceViewer = Nothing

        Exit Sub

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkCancel, _
                      m_section & ".ImagePrintDocument.EndPrint")

    End Sub

    ''' <summary>
    ''' Raised before each page to choose its orientation. The image is read before the counter is
    ''' incremented, so logged numbers are one-based: the first page reads Images(0) and logs "image
    ''' 1".
    ''' </summary>
    Private Sub m_imagePrintDocument_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles m_imagePrintDocument.QueryPageSettings
        On Error GoTo ErrorHandler

        Dim img As AtalaImage = m_workspaceViewer.Images.Item(m_currentPage)
        m_currentPage = m_currentPage + 1

        Dim currentProfileName As String = GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "ElnetoSoftware - Outlook")
        Dim forcedOrientation As String = GetSetting(currentProfileName, m_section, "UserForcedPageOrientation", "Auto")

        ' A stored "Landscape" or "Portrait" wins; any other value, including the default "Auto",
        ' falls back to comparing the image's dimensions.
        If forcedOrientation = "Landscape" Then
            e.PageSettings.Landscape = True
            WriteToLog("AtalasoftPrintImage", "Printing image " & m_currentPage & " in Landscape mode")
        ElseIf forcedOrientation = "Portrait" Then
            e.PageSettings.Landscape = False
            WriteToLog("AtalasoftPrintImage", "Printing image " & m_currentPage & " in Portrait mode")
        Else
            Dim ImageSize As Size = img.Size
            ' For example, a 3000x2000 image prints landscape, while a 2000x2000 image prints
            ' portrait because its width is not greater than its height.
            If ImageSize.Width > ImageSize.Height Then
                e.PageSettings.Landscape = True
                WriteToLog("AtalasoftPrintImage", "Printing image " & m_currentPage & " in Landscape mode")
            Else
                e.PageSettings.Landscape = False
                WriteToLog("AtalasoftPrintImage", "Printing image " & m_currentPage & " in Portrait mode")
            End If
        End If

        Exit Sub

' If the index runs past the image count or a setting cannot be read, the page keeps whatever
' settings it already had.
ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkCancel, _
                        m_section & ".ImagePrintDocument.QueryPageSettings")

    End Sub

#End Region

    ''' <summary>
    ''' Returns True after printing and closing the document. On error it shows two message boxes
    ''' and returns the False assigned at the start.
    ''' </summary>
    Public Function ProPrintImage(ByVal imagePathName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim ErrCode As Integer

        Dim docPrinter As Gnostice.Documents.Controls.WinForms.DocumentPrinter = Nothing
        Dim pageSettings As System.Drawing.Printing.PageSettings = Nothing
        Dim printerSettings As System.Drawing.Printing.PrinterSettings = Nothing
        Dim pageStart As Integer
        Dim pageEnd As Integer

        ' The printer name chooses which saved page settings file is loaded; it is empty when
        ' unset.
        Dim userPrinter As String = GetSetting(m_appTitle, m_section, "SettingsPrinterName", "")

        WriteToLog("ProPrintImage", "Using print settings to print file " & imagePathName & " to printer " & userPrinter)

        ProPrintImage = False
        ErrCode = 2

        Gnostice.Documents.Framework.ActivateLicense("YOUR-LICENSE-KEY")
        ErrCode = 4

        printerSettings = Nothing
        ' The printer name is made safe for file names before it is built into "PageSettings -
        ' <name>.xml".
        pageSettings = FetchPageSettings("PageSettings - " & CYSUtil.YSUtil_MakeValidFileName(userPrinter) & ".xml")

        ' Printer settings are only taken from the saved page settings; when those are missing,
        ' the print document keeps its own printer settings.
        If pageSettings IsNot Nothing AndAlso pageSettings.PrinterSettings IsNot Nothing Then
            printerSettings = pageSettings.PrinterSettings
        End If

        ErrCode = 6
        docPrinter = New Gnostice.Documents.Controls.WinForms.DocumentPrinter
        docPrinter.LoadDocument(imagePathName, "")

        ErrCode = 8
        ' Both options default to False when the settings are unset.
        docPrinter.AutoRotate = CBool(GetSetting(m_appTitle, m_section, "ImageAutoRotateWanted", CStr(False)))
        docPrinter.OffsetHardMargins = CBool(GetSetting(m_appTitle, m_section, "ImageOffsetHardMarginsWanted", CStr(False)))

        ErrCode = 10
        Dim pp As New Gnostice.Documents.Controls.WinForms.PagePositioning
        ' Stored integers are cast straight to the library's enums, so non-numeric text raises an
        ' error that jumps to ErrorHandler.
        pp.Horizontal = CType(CInt(GetSetting(m_appTitle, m_section, "ImagePagePositionHorizontal", CStr(0))), Gnostice.Documents.Controls.WinForms.HPagePosition)
        pp.Vertical = CType(CInt(GetSetting(m_appTitle, m_section, "ImagePagePositionVertical", CStr(0))), Gnostice.Documents.Controls.WinForms.VPagePosition)
        docPrinter.PagePositioning = pp

        ErrCode = 12
        docPrinter.PageScaling = CType(CInt(GetSetting(m_appTitle, m_section, "ImagePageScaling", CStr(0))), Gnostice.Documents.Controls.WinForms.PageScalingOptions)

        ErrCode = 14
        docPrinter.PrintDocument.DefaultPageSettings = pageSettings
        If printerSettings IsNot Nothing Then
            docPrinter.PrintDocument.PrinterSettings = printerSettings
        End If

        ErrCode = 16
        ' Defaults to printing all pages, with 0 for both range bounds.
        Dim pageTypes As Integer = CInt(GetSetting(m_appTitle, m_section, "ImagePageTypes", CStr(UserPrintChoice.All)))
        pageStart = CInt(GetSetting(m_appTitle, m_section, "ImagePageFrom", CStr(0)))
        pageEnd = CInt(GetSetting(m_appTitle, m_section, "ImagePageTo", CStr(0)))

        ' Any choice other than All is treated as Odd or Even here, and the later blocks set the
        ' same selection again.
        If pageTypes <> UserPrintChoice.All Then
            If pageTypes = UserPrintChoice.Odd Then
                docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.Odd
                WriteToLog("ProPrintImage", "Printing just Odd pages")
            Else
                docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.Even
                WriteToLog("ProPrintImage", "Printing just Even pages")
            End If
        End If


        If pageTypes = UserPrintChoice.All Then
            ' A custom range needs both bounds nonzero; if either is 0, every page is selected.
            If pageStart <> 0 And pageEnd <> 0 Then
                docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.CustomRange
                docPrinter.PageSelection.CustomRange = CStr(pageStart) & "-" & CStr(pageEnd)
                WriteToLog("ProPrintImage", "Printing pages " & CStr(pageStart) & "-" & CStr(pageEnd))
            Else
                docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.All
            End If
        Else
            Select Case pageTypes
                Case UserPrintChoice.All
                    docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.All
                Case UserPrintChoice.Odd
                    docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.Odd
                Case UserPrintChoice.Even
                    docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.Even
            End Select
        End If

        ' Applied last, so a nonzero range overrides an odd or even choice. With pageTypes Odd,
        ' from 3 and to 7, the selection ends as CustomRange "3-7".
        If pageStart <> 0 And pageEnd <> 0 Then
            docPrinter.PageSelection.SelectionType = Gnostice.Documents.Controls.WinForms.PageSelectionType.CustomRange
            docPrinter.PageSelection.CustomRange = CStr(pageStart) & "-" & CStr(pageEnd)
            WriteToLog("ProPrintImage", "Printing pages " & CStr(pageStart) & "-" & CStr(pageEnd))
        End If

        ErrCode = 20
        ' The file path is passed again even though the document was already loaded above.
        docPrinter.Print(imagePathName, "")

        ErrCode = 22
        ' Closing and disposing the printer here releases it on the success path; the error path
        ' only disposes it.
        docPrinter.CloseDocument()
        docPrinter.Dispose()
        docPrinter = Nothing

        pp = Nothing
        pageSettings = Nothing
        printerSettings = Nothing

        Return True

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkCancel, _
                        m_section & ".ProPrintImage")
        YSUtil_MsgBox("More Information => FileName: " & imagePathName & "; Printer: " & userPrinter, MsgBoxStyle.OkCancel, _
                        m_section & ".ProPrintImage")
        ' Only the printer object needs releasing here, since the settings objects are plain
        ' locals.
        If Not docPrinter Is Nothing Then docPrinter.Dispose()
        Exit Function

    End Function


End Class
