' Event handlers for an Outlook-backed settings page, which persist the user's choices through
' SaveSetting under the m_section key. The four folder buttons pass m_synchronizeFolderList or
' m_printNowFolderList to CExtendedMAPIProperties.PickOutlookFolders, which fills the list. The
' handler then writes the folder count and indexed per-folder keys, rebuilds the matching list box
' and calls SetDirty. Filter text boxes tick their own checkbox and select optFilterOnlyThose when
' they hold text, and most other edits just call SetDirty. The folder pickers read
' m_host.OutlookApplication, so SetHost must have run before any of them is clicked.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports ElnetoShared.CYSUtil
Imports AutoPrint.AutoPrint
Imports ElnetoInterfaceEngine
Imports ElnetoShared

Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements IModulePropAPI

    ''' <summary>
    ''' Same flow as cmdChooseMultiFolder_Click, but passes False where that handler passes True.
    ''' Any error in the pick or save loop, including GetOutlookFolder failing for a saved ID, jumps
    ''' to Err and is shown in a message box. Settings written before the failure stay written.
    ''' </summary>
    Private Sub cmdChooseSingleFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseSingleFolder.Click
        On Error GoTo Err
        Dim outlookApp As Microsoft.Office.Interop.Outlook.Application
        Dim entryId As String

        outlookApp = m_host.OutlookApplication

        Dim outlookFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim folderName As String
        Dim storeId As String
        Dim gotFolder As Boolean
        Dim i As Integer
        Dim helpText As String

        Dim eMapi As New CExtendedMAPIProperties

        helpText = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(72))
        gotFolder = eMapi.PickOutlookFolders(outlookApp, False, m_synchronizeFolderList, helpText, "")
        eMapi = Nothing 'cleanup

        If gotFolder Then
            Me.lstFolderName.ClearItems()
            ' The count is written before the per-folder keys, and the keys are indexed from i,
            ' which starts at 0. With two folders picked, FolderCount is "2" and the keys are
            ' FolderName0/FolderName1, FolderEntryId0/1, FolderStoreId0/1 and FolderFullPath0/1.
            ' Keys left from an earlier, larger selection are not deleted here, so FolderCount
            ' decides how many entries are current.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderCount", m_synchronizeFolderList.Count.ToString)
            Dim nextFolder As KeyValuePair(Of String, CFolder)
            For Each nextFolder In m_synchronizeFolderList
                'store full component ID, so we know where to get it next time
                folderName = nextFolder.Value.Name
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderName" & i, folderName)
                entryId = nextFolder.Value.EntryId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderEntryId" & i, entryId)
                storeId = nextFolder.Value.StoreId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderStoreId" & i, storeId)
                ' The folder is resolved from its entry and store IDs only to record its
                ' FolderPath. If this returns Nothing, reading FolderPath raises and control goes
                ' to Err.
                outlookFolder = GetOutlookFolder(entryId, storeId)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderFullPath" & i, outlookFolder.FolderPath)
                outlookFolder = Nothing
                Me.lstFolderName.AddItem(folderName)
                i += 1
            Next
            SetDirty()

        End If

        outlookApp = Nothing	'cleanup
        Exit Sub
Err:	'if user exits without selecting a folder

        Dim errorMsg As String = "Error occurred.  Reason: " + Err.Description
        YSUtil_MsgBox(errorMsg, MsgBoxStyle.OkOnly, "AutoPrint.ChooseSingleFolderClick")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Multi-select version of the synchronize-folder picker. It has no On Error handler, so an
    ''' exception from the picker, GetOutlookFolder or SaveSetting leaves this method unhandled,
    ''' with the list box possibly half rebuilt.
    ''' </summary>
    Private Sub cmdChooseMultiFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseMultiFolder.Click
        Dim outlookApp As Microsoft.Office.Interop.Outlook.Application
        outlookApp = m_host.OutlookApplication

        Dim outlookFolder As Microsoft.Office.Interop.Outlook.MAPIFolder


        Dim folderName As String
        Dim entryId As String
        Dim storeId As String
        Dim gotFolder As Boolean
        Dim i As Integer
        Dim helpText As String

        Dim eMapi As New CExtendedMAPIProperties

        helpText = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(72))
        gotFolder = eMapi.PickOutlookFolders(outlookApp, True, m_synchronizeFolderList, helpText, "")
        eMapi = Nothing 'cleanup

        If gotFolder Then
            Me.lstFolderName.ClearItems()
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderCount", m_synchronizeFolderList.Count.ToString)

            Dim nextFolder As KeyValuePair(Of String, CFolder)
            For Each nextFolder In m_synchronizeFolderList
                'store full component ID, so we know where to get it next time
                folderName = nextFolder.Value.Name
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderName" & i, folderName)
                entryId = nextFolder.Value.EntryId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderEntryId" & i, entryId)
                storeId = nextFolder.Value.StoreId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderStoreId" & i, storeId)
                outlookFolder = GetOutlookFolder(entryId, storeId)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderFullPath" & i, outlookFolder.FolderPath)
                outlookFolder = Nothing
                Me.lstFolderName.AddItem(folderName)
                i += 1
            Next nextFolder
            SetDirty()
        End If
        outlookApp = Nothing	'cleanup

    End Sub

    ''' <summary>
    ''' Print-now counterpart of the single-folder picker. It uses the PrintNow-prefixed keys and
    ''' m_printNowFolderList, and it does not resolve the folder or store a FolderFullPath key.
    ''' outlookFolder is declared but never assigned.
    ''' </summary>
    Private Sub cmdPrintNowChooseSingleFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintNowChooseSingleFolder.Click
        On Error GoTo Err
        Dim outlookApp As Microsoft.Office.Interop.Outlook.Application
        Dim entryId As String

        outlookApp = m_host.OutlookApplication

        Dim outlookFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim folderName As String
        Dim storeId As String
        Dim gotFolder As Boolean
        Dim i As Integer
        Dim helpText As String

        Dim eMapi As New CExtendedMAPIProperties

        helpText = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(72))
        gotFolder = eMapi.PickOutlookFolders(outlookApp, False, m_printNowFolderList, helpText, "")
        eMapi = Nothing 'cleanup

        If gotFolder Then
            Me.lstPrintNowFolderName.ClearItems()
            ' PrintNowFolderCount is written first, then PrintNowFolderName/EntryId/StoreId with
            ' indexes from 0 up to the count minus one.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderCount", m_printNowFolderList.Count.ToString)
            Dim nextFolder As KeyValuePair(Of String, CFolder)
            For Each nextFolder In m_printNowFolderList
                'store full component ID, so we know where to get it next time
                folderName = nextFolder.Value.Name
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderName" & i, folderName)
                entryId = nextFolder.Value.EntryId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderEntryId" & i, entryId)
                storeId = nextFolder.Value.StoreId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderStoreId" & i, storeId)
                Me.lstPrintNowFolderName.AddItem(folderName)
                i += 1
            Next
            SetDirty()

        End If

        outlookApp = Nothing	'cleanup
        Exit Sub
Err:	'if user exits without selecting a folder

        Dim errorMsg As String = "Error occurred.  Reason: " + Err.Description
        YSUtil_MsgBox(errorMsg, MsgBoxStyle.OkOnly, "AutoPrint.PrintNowChooseSingleFolderClick")
        Exit Sub

    End Sub


    ''' <summary>
    ''' Multi-select print-now picker, with no error handler. The two WriteToLog calls use the same
    ''' text, but the second runs after PickOutlookFolders returns, so it logs the list size after
    ''' the picker has changed it.
    ''' </summary>
    Private Sub cmdPrintNowChooseMultiFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintNowChooseMultiFolder.Click
        Dim outlookApp As Microsoft.Office.Interop.Outlook.Application
        WriteToLog("cmdPrintNowChooseMultiFolder.Click",
                "Picking folders with " + m_printNowFolderList.Count.ToString + " folders already chosen")
        outlookApp = m_host.OutlookApplication

        Dim folderName As String
        Dim entryId As String
        Dim storeId As String
        Dim gotFolder As Boolean
        Dim i As Integer
        Dim helpText As String

        Dim eMapi As New CExtendedMAPIProperties

        helpText = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(72))
        gotFolder = eMapi.PickOutlookFolders(outlookApp, True, m_printNowFolderList, helpText, "")
        eMapi = Nothing 'done with it
        WriteToLog("cmdPrintNowChooseMultiFolder.Click",
                "Picking folders with " + m_printNowFolderList.Count.ToString + " folders already chosen")

        If gotFolder Then
            Me.lstPrintNowFolderName.ClearItems()
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderCount", m_printNowFolderList.Count.ToString)
            Dim nextFolder As KeyValuePair(Of String, CFolder)
            For Each nextFolder In m_printNowFolderList
                'store full component ID, so we know where to get it next time
                folderName = nextFolder.Value.Name
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderName" & i, folderName)
                entryId = nextFolder.Value.EntryId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderEntryId" & i, entryId)
                storeId = nextFolder.Value.StoreId
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderStoreId" & i, storeId)
                Me.lstPrintNowFolderName.AddItem(folderName)
                i += 1
            Next nextFolder
            SetDirty()
        End If

        outlookApp = Nothing	'cleanup
    End Sub


    ''' <summary>
    ''' The dialog's owner is the current foreground window, and it starts in the temporary folder
    ''' path. Help string 77 is its prompt.
    ''' </summary>
    Private Sub cmdSaveFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveFolder.Click
        Dim hWnd As Integer = GetForegroundWindow()
        Dim rootFolder As String
        Dim folderPath As String = YSUtil_GetTempFolderPath()
        rootFolder = YSUtil_ChooseFolder_Display(
            hWnd,
            YSUtil_GetHelpForControl(m_langStrings, CStr(77)),
            True,
            folderPath)
        ' An empty result leaves txtSaveFolder unchanged. SetDirty still runs below, so cancelling
        ' the dialog also marks the page dirty.
        If rootFolder <> "" Then
            rootFolder = YSUtil_FixPath(rootFolder)
            ' The section name is appended as a subfolder unless it already appears anywhere in
            ' the path. String.Contains is an ordinal, case-sensitive check. For example, if the
            ' fixed path is C:\Out\ and m_section is Print, the text box gets C:\Out\Print\.
            If rootFolder.Contains(m_section) = False Then
                rootFolder = rootFolder + m_section + "\"
            End If
            txtSaveFolder.Text = rootFolder
        End If
        SetDirty()
    End Sub

    ''' <summary>
    ''' Choosing all emails clears all four filter checkboxes but keeps the filter text. Leaving
    ''' that option re-checks only the filters whose text box is non-empty, so the earlier filters
    ''' come back without retyping.
    ''' </summary>
    Private Sub optFilterAllEmails_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFilterAllEmails.CheckedChanged
        ' eventSender is late-bound under Option Strict Off, so Checked is looked up at run time.
        If eventSender.Checked Then
            Me.chkFilterSubject.CheckState = CheckState.Unchecked
            Me.chkFilterSender.CheckState = CheckState.Unchecked
            Me.chkFilterSenderAddress.CheckState = CheckState.Unchecked
            Me.chkFilterTo.CheckState = CheckState.Unchecked
        Else
            If Me.txtSubject.Text <> "" Then
                Me.chkFilterSubject.CheckState = CheckState.Checked
            End If
            If Me.txtSender.Text <> "" Then
                Me.chkFilterSender.CheckState = CheckState.Checked
            End If
            If Me.txtFilterSenderAddress.Text <> "" Then
                Me.chkFilterSenderAddress.CheckState = CheckState.Checked
            End If
            If Me.txtFilterTo.Text <> "" Then
                Me.chkFilterTo.CheckState = CheckState.Checked
            End If
        End If

        SetDirty()
    End Sub

    ''' <summary>
    ''' Typing a sender address switches the page to filtering and ticks that filter. Clearing the
    ''' text does not untick it, so an empty but checked filter can remain.
    ''' </summary>
    Private Sub txtFilterSenderAddress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilterSenderAddress.TextChanged
        If Me.txtFilterSenderAddress.Text <> "" Then
            Me.optFilterOnlyThose.Checked = True
            Me.chkFilterSenderAddress.CheckState = CheckState.Checked
        End If

        SetDirty()
    End Sub

    ''' <summary>
    ''' Same rule as the sender-address box: non-empty text selects optFilterOnlyThose and checks
    ''' chkFilterTo, and empty text changes nothing but the dirty flag.
    ''' </summary>
    Private Sub txtFilterTo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilterTo.TextChanged
        If Me.txtFilterTo.Text <> "" Then
            Me.optFilterOnlyThose.Checked = True
            Me.chkFilterTo.CheckState = CheckState.Checked
        End If

        SetDirty()

    End Sub

    Private Sub txtPauseForSeconds_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPauseForSeconds.TextChanged
        SetDirty()
    End Sub

    Private Sub chkMarkAsReadWanted_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMarkAsReadWanted.CheckedChanged
        SetDirty()
    End Sub

    Private Sub chkRemoveEmailHeaderWanted_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRemoveEmailHeaderWanted.CheckedChanged
        SetDirty()
    End Sub
    Private Sub chkPageNumbersWanted_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPageNumbersWanted.CheckedChanged
        SetDirty()
    End Sub
    Private Sub chkIncludeAccountNameWanted_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIncludeAccountNameWanted.CheckedChanged
        SetDirty()
    End Sub
    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if it is attached with AddHandler.
    ''' </summary>
    Private Sub chkIncludeAttachmentNames_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetDirty()
    End Sub

    ''' <summary>
    ''' Any attachment filter text turns attachment printing on. Emptying the box leaves
    ''' chkPrintAttachmentsWanted as it is.
    ''' </summary>
    Private Sub txtPrintAttachmentsFilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPrintAttachmentsFilter.TextChanged
        If Me.txtPrintAttachmentsFilter.Text <> "" Then
            Me.chkPrintAttachmentsWanted.CheckState = CheckState.Checked
        End If
        SetDirty()
    End Sub

    Private Sub txtSaveFolder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSaveFolder.TextChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Non-empty sender text selects filtering and checks chkFilterSender, matching the other
    ''' filter text boxes.
    ''' </summary>
    Private Sub txtSender_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSender.TextChanged
        If txtSender.Text <> "" Then
            Me.optFilterOnlyThose.Checked = True
            Me.chkFilterSender.CheckState = CheckState.Checked
        End If

        SetDirty()
    End Sub

    ''' <summary>
    ''' Non-empty subject text selects filtering and checks chkFilterSubject. Deleting the text
    ''' never unchecks it.
    ''' </summary>
    Private Sub txtSubject_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSubject.TextChanged
        If txtSubject.Text <> "" Then
            Me.optFilterOnlyThose.Checked = True
            Me.chkFilterSubject.CheckState = CheckState.Checked
        End If

        SetDirty()

    End Sub

    Private Sub txtExceptionsList_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtExceptionsList.TextChanged
        SetDirty()
    End Sub
    ''' <summary>
    ''' No Handles clause is present, so this runs only if attached with AddHandler.
    ''' </summary>
    Private Sub chkPrintEmailOptions_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetDirty()
    End Sub

    ''' <summary>
    ''' m_initializing is true for the whole load. Language strings are loaded before the help text
    ''' and the localized control strings that use them, and saved values are loaded before
    ''' RefreshErrorState checks them.
    ''' </summary>
    Private Sub UC1_Load() Handles MyBase.Load
        m_initializing = True
        YSUtil_SetTheme(Me)
        YSUtil_LoadLanguageStrings(m_langStrings, m_section)

        LoadHelpText()
        SetControlsWithLocalStrings()
        LoadValues()
        RefreshErrorState()


        'reset tab control
        vsIndexTab1.SelectedIndex = 0
        vsIndexTab1.ScrollToSelectedTab()
        ' The dirty flag is cleared after LoadValues and the tab reset, so handlers that called
        ' SetDirty while values were being filled in do not leave a freshly opened page marked as
        ' changed.
        m_isDirty = False
        m_initializing = False

    End Sub

    ''' <summary>
    ''' Releases the two folder lists and the host reference. This method has no Handles clause, so
    ''' nothing in this file calls it.
    ''' </summary>
    Private Sub UserControl_Terminate()
        m_printNowFolderList = Nothing
        m_synchronizeFolderList = Nothing
        m_host = Nothing
    End Sub

    ''' <summary>
    ''' m_host is assigned before the three loaders run. It must also be set before any
    ''' folder-picker button is used, since those read m_host.OutlookApplication.
    ''' </summary>
    Public Sub SetHost(ByRef theHost As Object) Implements IModulePropAPI.SetHost
        m_host = theHost
        LoadCategories()
        LoadPageNumberPositions()
        LoadPageNumberAlignments()
    End Sub

    ''' <summary>
    ''' Reports m_isDirty. That flag is cleared at the end of UC1_Load, and every edit handler here
    ''' calls SetDirty.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean
        Get
            Dirty = m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' Only the direct children in Me.Controls are set, each through a late-bound call. In Windows
    ''' Forms, nested controls follow their container's Enabled state, so a disabled container
    ''' disables what it holds.
    ''' </summary>
    WriteOnly Property Enabled() As Boolean Implements IModulePropAPI.Enabled
        Set(ByVal Value As Boolean)
            Dim c As Object
            For Each c In Me.Controls
                c.Enabled = Value
            Next
        End Set
    End Property


End Class
