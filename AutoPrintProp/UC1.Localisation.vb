' Fills the captions of the UC1 settings control with strings from the language table
' m_langStrings, so the form shows the loaded language. Its one routine,
' SetControlsWithLocalStrings, turns each numeric key into a string with CStr, looks it up through
' YSUtil_GetHelpForControl, and assigns the result to a control's Text or Caption. It reads
' m_langStrings and the designer controls directly, so both must already exist when it runs.
Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.ModuleAPI
Imports ElnetoInterfaceEngine.ErrorParams
Imports ElnetoShared

Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements IModulePropAPI

#Region "Localisation"

    ''' <summary>
    ''' Each assignment is independent, so the order of lines only decides which control is filled
    ''' first. A key maps to exactly one control, except keys 4 and 6, which are reused for the
    ''' Print Now folder buttons.
    ''' </summary>
    Private Sub SetControlsWithLocalStrings()

#Region " Standard strings "


        'Tabs
        vsIndexTab1.TabPages(0).Text = YSUtil_GetHelpForControl(m_langStrings, CStr(102))
        ' The tab captions are set by position, so this assumes vsIndexTab1 has at least four
        ' pages in the order the keys 102, 106, 108 and 110 expect.
        vsIndexTab1.TabPages(1).Text = YSUtil_GetHelpForControl(m_langStrings, CStr(106))
        vsIndexTab1.TabPages(2).Text = YSUtil_GetHelpForControl(m_langStrings, CStr(108))
        vsIndexTab1.TabPages(3).Text = YSUtil_GetHelpForControl(m_langStrings, CStr(110))

        frmIncomingFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(1))
        ' These two button captions come from keys 4 and 6, which are reused by
        ' cmdPrintNowChooseSingleFolder and cmdPrintNowChooseMultiFolder further down, so editing
        ' those strings changes both tabs.
        cmdChooseSingleFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(4))
        cmdChooseMultiFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(6))

        frmIncomingFilterRules.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(8))
        optFilterAllEmails.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(10))
        optFilterOnlyThose.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(12))

        chkFilterSubject.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(16))
        ' Setting Text on a text box replaces whatever it holds, so calling this routine after
        ' saved filter values are put into txtSubject, txtSender, txtFilterSenderAddress or
        ' txtFilterTo would overwrite them. Each box's key is one above its check box's key, for
        ' example 16 and 17.
        txtSubject.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(17))

        chkFilterSender.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(19))
        txtSender.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(20))

        chkFilterSenderAddress.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(22))
        txtFilterSenderAddress.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(23))

        chkFilterTo.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(25))
        txtFilterTo.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(26))

        frmIncomingWhatToPrint.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(28))
        chkPrintEmailWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(30))
        chkPrintAttachmentsWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(32))
        ' Label2 takes key 34 and the attachment filter text box below it takes key 35, following
        ' the same label-then-box numbering.
        Label2.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(34))
        txtPrintAttachmentsFilter.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(35))

        ' lstFolderName is assigned through Caption rather than Text, as is lstPrintNowFolderName
        ' later.
        lstFolderName.Caption = YSUtil_GetHelpForControl(m_langStrings, CStr(142))

        frmImageOptions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(58))
        lblImageOptions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(144))
        chkFitToResize.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(62))
        chkCenterPage.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(80))

        frmPrinterAndPageSetup.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(146))
        lblPrinterPageSetupInstructions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(83))
        cmdPrinterPageSetup.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(84))

        frmCategorizeEmails.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(220))
        lblCategorizeEmailsInstructions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(222))
        lblCategorizeEmailsWhen.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(224))
        lblCategorizeEmailsPrinted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(226))

        frameMarkAsReadWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(158))
        chkMarkAsReadWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(160))

        chkRemoveEmailHeaderWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(200))

        chkPageNumbersWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(202))
        lblPageNumbersInstructions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(204))

        chkIncludeAccountNameWanted.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(216))

        lbl1PauseForSeconds.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(164))
        lbl2PauseforSeconds.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(166))

        grpPDFOptions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(168))
        cmdPrintMethod.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(170))

        frmTempFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(64))
        ' txtSaveFolder's contents are replaced by the string for key 65 each time this runs, so
        ' any folder path already in it is lost.
        txtSaveFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(65))
        cmdSaveFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(67))

        Label6.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(71))

        framePrintNow.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(112))
        optPrintNowObeySettings.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(114))
        optPrintNowPrintEverything.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(116))
        lstPrintNowFolderName.Caption = YSUtil_GetHelpForControl(m_langStrings, CStr(118))
        ' These Print Now folder buttons deliberately reuse keys 4 and 6 from the incoming-folder
        ' buttons so both pairs show the same wording.
        cmdPrintNowChooseSingleFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(4))
        cmdPrintNowChooseMultiFolder.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(6))
        lblFolderProgress.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(120))
        lblMailProgress.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(122))
        cmdPrintNow.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(124))
        cmdCancel.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(126))

        ' The exception and print-email groups are filled last, and their keys run from 130 to 140
        ' in steps of two.
        GroupExceptions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(130))
        lblExceptionInstructions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(132))
        lblExceptionsList.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(134))
        grpPrintEmailOptions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(136))
        lblPrintEmailOptions.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(138))
        chkPrintWithOutlook.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(140))
#End Region

    End Sub


#End Region

End Class
