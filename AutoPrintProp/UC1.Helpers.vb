Imports ElnetoShared

Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Marks the page changed. Values put into the controls while the page loads do not count.
    ''' </summary>
    Private Sub SetDirty()
        ' m_initializing is True only while a Load routine fills its controls, so TextChanged
        ' handlers that fire during loading call SetDirty without marking the page changed.
        If Not m_initializing Then m_isDirty = True
    End Sub

    ''' <summary>
    ''' The hot help texts, keyed by control name, from the help section of the strings file.
    ''' </summary>
    Private Sub LoadHelpText()
        ' The section name is m_section plus "Help". HandleMouseMove later looks up these texts by
        ' control name through YSUtil_GetHelpForControl.
        YSUtil_LoadLanguageStrings(m_helpTexts, m_section & "Help")
    End Sub

    ''' <summary>
    ''' Fills the category list with "(none)" and Outlook's categories, then selects the saved
    ''' status and the category saved for it.
    ''' </summary>
    Private Sub LoadCategories()
        ' The flag stays set until the saved category has been assigned at the end, so filling and
        ' selecting the combos does not mark the page changed.
        m_initializing = True
        cboDefaultCategory.ClearItems()
        cboDefaultCategory.AddItem("(none)")
        ' The categories are read late-bound from the MAPI namespace, and the loop starts at 1
        ' because Outlook collections are 1-based. With no categories, the list holds only
        ' "(none)".
        Dim theCategories As Object = m_host.OutlookApplication.GetNamespace("MAPI").Categories
        For i As Integer = 1 To theCategories.Count
            cboDefaultCategory.AddItem(theCategories.Item(i).Name)
        Next
        cboPrintEmailStatus.Text = GetSetting(YSUtil_GetAppTitle(), m_section, "PrintStatusSuccess", "Successfully")
        ' Only the exact text "Successfully" reads the success key. Any other status, such as
        ' "Unsuccessfully", reads the failure key, as Apply does when it writes one of the two.
        If cboPrintEmailStatus.Text = "Successfully" Then
            cboDefaultCategory.Text = GetSetting(YSUtil_GetAppTitle(), m_section, "PrintSuccessCategory", "")
        Else
            cboDefaultCategory.Text = GetSetting(YSUtil_GetAppTitle(), m_section, "PrintFailureCategory", "")
        End If
        ' An empty stored category is shown as "(none)", which is the reverse of Apply storing
        ' "(none)" as an empty string.
        If cboDefaultCategory.Text = "" Then cboDefaultCategory.Text = "(none)"
        m_initializing = False
    End Sub

    Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        ' Each entry is tagged with "AutoPrint.UC1" and the caller's name. PrintNow, for example,
        ' passes "PrintNow".
        Call New CLog().SaveMessage("AutoPrint.UC1", functionName, msg, False)
    End Sub

    Private Sub cmdPrintNow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrintNow.Click
        ' The Boolean result is ignored here because PrintNow reports its own errors in a message
        ' box.
        PrintNow()
    End Sub

    Private Sub cmdPrinterPageSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrinterPageSetup.Click
        Dim theForm As New frmPrinterPageSetups
        theForm.ShowDialog()
    End Sub

    Private Sub cmdPrintMethod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrintMethod.Click
        Dim theForm As New frmPrintMethod
        ' The strings are passed in before ShowDialog, which blocks until the dialog closes.
        theForm.LangStrings = m_langStrings
        theForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Moving over a control sends the host that control's help text (one call per control).
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _
            chkAutomaticallyPrintIncomingEmail.MouseMove, lstFolderName.MouseMove, cmdChooseSingleFolder.MouseMove,
            cmdChooseMultiFolder.MouseMove, optFilterAllEmails.MouseMove, optFilterOnlyThose.MouseMove,
            chkFilterSubject.MouseMove, txtSubject.MouseMove, chkFilterSender.MouseMove, txtSender.MouseMove,
            chkFilterSenderAddress.MouseMove, txtFilterSenderAddress.MouseMove, chkFilterTo.MouseMove, txtFilterTo.MouseMove,
            chkPrintEmailWanted.MouseMove, chkPrintAttachmentsWanted.MouseMove, txtPrintAttachmentsFilter.MouseMove,
            chkFitToResize.MouseMove, chkCenterPage.MouseMove, cmdPrinterPageSetup.MouseMove, cboDefaultCategory.MouseMove,
            cboPrintEmailStatus.MouseMove, chkMarkAsReadWanted.MouseMove, chkRemoveEmailHeaderWanted.MouseMove,
            chkPageNumbersWanted.MouseMove, cboPageNumberPosition.MouseMove, cboPageNumbersAlignment.MouseMove,
            chkIncludeAccountNameWanted.MouseMove, txtPauseForSeconds.MouseMove, cmdPrintMethod.MouseMove,
            optPrintNowObeySettings.MouseMove, optPrintNowPrintEverything.MouseMove, lstPrintNowFolderName.MouseMove,
            cmdPrintNowChooseSingleFolder.MouseMove, cmdPrintNowChooseMultiFolder.MouseMove, cmdPrintNow.MouseMove,
            cmdCancel.MouseMove, txtExceptionsList.MouseMove, chkPrintWithOutlook.MouseMove, txtSaveFolder.MouseMove,
            cmdSaveFolder.MouseMove
        ' The cast needs a Control sender. HandleMouseMove makes no host call when this name
        ' matches the last one sent.
        Dim theControlName As String = CType(sender, Control).Name
        HandleMouseMove(theControlName)
    End Sub

End Class
