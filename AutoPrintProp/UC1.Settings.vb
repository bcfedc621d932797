' Keeps the AutoPrint property page and its stored settings in step, using Visual Basic's
' SaveSetting and GetSetting under the application title and m_section. LoadValues reads every
' option into the controls and rebuilds the two folder dictionaries (watched folders and print-now
' folders), each keyed by "EntryId:StoreId". Apply checks the choices with prompts that can end it
' early, then writes the controls back and clears m_isDirty only when it runs to the end.
' SendPropMessage, GetOutlookFolder and the Cancel handler are small helpers around that pair, the
' last just raising m_cancelWanted.
Option Strict Off
Option Explicit On

Imports ElnetoShared
Imports ElnetoInterfaceEngine

Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements IModulePropAPI

    ''' <summary>
    ''' Writes the page back to stored settings in a fixed order, stopping at several user prompts.
    ''' An early exit leaves everything saved up to that point, nothing after it, and m_isDirty
    ''' still set.
    ''' </summary>
    Public Sub Apply() Implements IModulePropAPI.Apply

        Dim theAnswer As MsgBoxResult
        Dim j As Integer
        Dim theFolderCount As Integer
        Dim s As String
        Dim AutoPrintIncoming As Boolean

        AutoPrintIncoming = chkAutomaticallyPrintIncomingEmail.Checked

        ' Saved before any check, so this flag is kept even when a later prompt ends Apply.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AutomaticallyPrintIncomingEmailWanted", chkAutomaticallyPrintIncomingEmail.Checked)
        'If AutoPrint Incoming is selected, set up the auto print incoming mail feature
        If AutoPrintIncoming = True Then
            ' Only a warning: with both print options off, Apply still goes on and saves.
            If chkPrintEmailWanted.CheckState = CheckState.Unchecked And chkPrintAttachmentsWanted.CheckState = CheckState.Unchecked Then
                s = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 176)
                MsgBox(s, vbOKOnly, m_friendlyName)
            End If
            If (chkPrintAttachmentsWanted.CheckState = CheckState.Checked) Then
                ' An empty attachment filter becomes "*.*" before it is saved further down, so
                ' "print attachments" never stores a blank filter.
                If txtPrintAttachmentsFilter.Text = "" Then
                    txtPrintAttachmentsFilter.Text = "*.*"
                End If
            End If

            If chkPrintEmailWanted.CheckState = CheckState.Checked Or chkPrintAttachmentsWanted.CheckState = CheckState.Checked Then

                'Check that the user selected at least one mail folder for the automated email process
                theFolderCount = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderCount", "0")
                ' The count comes from the stored FolderCount, not from the list on screen, so
                ' folders added but never stored still count as zero here; Option Strict Off turns
                ' the stored string into the Integer.
                If theFolderCount = 0 Then
                    s = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 178)
                    theAnswer = MsgBox(s, vbYesNo, m_friendlyName)
                    ' Yes means the user wants to pick folders first: Apply stops after the
                    ' notice, with only the auto-print flag saved. No shows a different notice and
                    ' carries on saving.
                    If theAnswer = MsgBoxResult.Yes Then
                        s = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 180)
                        MsgBox(s, vbOKOnly, m_friendlyName)
                        Exit Sub
                    Else
                        s = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 182)
                        MsgBox(s, vbOKOnly, m_friendlyName)
                    End If
                End If
            End If
        End If

        ' CheckState values are stored as their numbers ("0" unchecked, "1" checked, "2"
        ' indeterminate), which is what LoadValues reads back with defaults such as "0" and "1".
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintEmailWanted", chkPrintEmailWanted.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintAttachmentsWanted", chkPrintAttachmentsWanted.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterEnabled", optFilterOnlyThose.Checked)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSubjectEnabled", chkFilterSubject.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSubjectText", txtSubject.Text)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderEnabled", chkFilterSender.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderText", txtSender.Text)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderAddressEnabled", chkFilterSenderAddress.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderAddressText", txtFilterSenderAddress.Text)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterToEnabled", chkFilterTo.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterToText", txtFilterTo.Text)
        ' Stored here as typed; the quote stripping below may store it a second time in its
        ' cleaned form.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterAttachmentsText", txtPrintAttachmentsFilter.Text)
        ' A subject filter with no "*" is queried. Answering Yes keeps it as is, while No or
        ' Cancel ends Apply and leaves the settings from here down unsaved.
        If chkFilterSubject.CheckState <> CheckState.Unchecked Then
            j = InStr(1, txtSubject.Text, "*")
            If j = 0 Then
                s = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 184)
                theAnswer = MsgBox(s, vbYesNoCancel, m_friendlyName)
                If theAnswer = MsgBoxResult.No Or theAnswer = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If
        If chkPrintAttachmentsWanted.CheckState <> CheckState.Unchecked Then
            Dim theFilter As String = txtPrintAttachmentsFilter.Text
            ' Replace removes every double quote, not just the first, so "\"*.pdf\"" becomes *.pdf
            ' in both the text box and the stored value.
            If theFilter.StartsWith("""") Then
                theFilter = theFilter.Replace("""", "")
                txtPrintAttachmentsFilter.Text = theFilter
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterAttachmentsText", txtPrintAttachmentsFilter.Text)
            End If
            ' Runs on the already stripped text, so a filter wrapped in both kinds of quote loses
            ' both.
            If theFilter.StartsWith("'") Then
                theFilter = theFilter.Replace("'", "")
                txtPrintAttachmentsFilter.Text = theFilter
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterAttachmentsText", txtPrintAttachmentsFilter.Text)
            End If
            ' Checks the cleaned text. For example "*.pdf" passes silently, while "invoice.pdf"
            ' brings up the Yes/No/Cancel prompt, where only Yes continues.
            j = InStr(1, txtPrintAttachmentsFilter.Text, "*")
            If j = 0 Then
                s = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 186)
                theAnswer = MsgBox(s, vbYesNoCancel, m_friendlyName)
                If theAnswer = MsgBoxResult.No Or theAnswer = MsgBoxResult.Cancel Then Exit Sub
            End If
        End If
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintStatusSuccess", cboPrintEmailStatus.Text)
        ' FitToResize and CenterPage are stored as "True"/"False", unlike the CheckState numbers
        ' above, because LoadValues reads these two back as Booleans.
        If chkFitToResize.CheckState <> CheckState.Unchecked Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FitToResize", True)
        Else
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FitToResize", False)
        End If
        If chkCenterPage.CheckState <> CheckState.Unchecked Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "CenterPage", True)
        Else
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "CenterPage", False)
        End If
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "MarkAsReadWanted", chkMarkAsReadWanted.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "RemoveEmailHeaderWanted", chkRemoveEmailHeaderWanted.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PageNumbersWanted", chkPageNumbersWanted.CheckState)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PageNumberPosition", cboPageNumberPosition.Text)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PageNumberAlignment", cboPageNumbersAlignment.Text)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "IncludeAccountNameWanted", chkIncludeAccountNameWanted.CheckState)
        ' Text that is not numeric is not saved, so the last stored pause stays in effect.
        If IsNumeric(txtPauseForSeconds.Text) Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PauseForSeconds", txtPauseForSeconds.Text)
        End If

        Dim theTempPath As String
        ' Makes sure the folder ends in a separator: "C:\Temp" is stored as "C:\Temp\", while
        ' "C:\Temp\" or "C:/Temp/" is kept as typed. An empty box gives "\".
        If txtSaveFolder.Text.EndsWith("\") Or txtSaveFolder.Text.EndsWith("/") Then
            theTempPath = txtSaveFolder.Text
        Else
            theTempPath = txtSaveFolder.Text & "\"
        End If
        ' Receives the path with its trailing separator, before it is stored as TempPath.
        CYSUtil.YSUtil_MakeFullPath(theTempPath)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TempPath", theTempPath)

        ' The one category box feeds two keys, and the status combo decides which one is written.
        ' The other key keeps its old value. "(none)" is stored as an empty string.
        If cboPrintEmailStatus.Text = "Successfully" Then
            If cboDefaultCategory.Text = "(none)" Then
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintSuccessCategory", "")
            Else
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintSuccessCategory", cboDefaultCategory.Text)
            End If
        Else
            If cboDefaultCategory.Text = "(none)" Then
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintFailureCategory", "")
            Else
                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintFailureCategory", cboDefaultCategory.Text)
            End If
        End If

        ' Inverted on purpose: the "obey settings" option stores PrintNowPrintEverything as False,
        ' and any other state stores True.
        If optPrintNowObeySettings.Checked = True Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowPrintEverything", False)
        Else
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowPrintEverything", True)
        End If
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ExceptionsList", txtExceptionsList.Text)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintWithOutlook", chkPrintWithOutlook.CheckState)

        ' Reached only when no prompt ended Apply, so an early exit leaves the page marked as
        ' changed.
        m_isDirty = False

    End Sub

    ''' <summary>
    ''' Fills every control from stored settings, with the defaults given in each call. It rebuilds
    ''' m_synchronizeFolderList and m_printNowFolderList from scratch. Any runtime error jumps to
    ''' EH, which leaves the controls set so far and skips the rest of the load.
    ''' </summary>
    Public Sub LoadValues() Implements IModulePropAPI.LoadValues
        On Error GoTo EH

        Dim count As Integer
        Dim i As Integer
        Dim theFolderName As String
        Dim EntryId As String
        Dim StoreId As String
        Dim FullPath As String
        Dim a_folder As CFolder
        Dim theTempPath As String
        Dim theBoxChecked As Boolean
        ' A progress marker, updated as loading moves on, that EH puts into the error text to show
        ' how far loading got. The numbers are arbitrary labels.
        Dim theLineNumber As Integer = 10

        ' GetSetting returns strings, and Option Strict Off converts them: "True"/"False" become
        ' Booleans and "0"/"1"/"2" become CheckState values.
        chkAutomaticallyPrintIncomingEmail.Checked = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "AutomaticallyPrintIncomingEmailWanted", "True")
        chkFilterSubject.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSubjectEnabled", "0")
        txtSubject.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSubjectText", "")
        theLineNumber = 12
        chkFilterSender.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderEnabled", "0")
        txtSender.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderText", "")
        theLineNumber = 14
        chkFilterSenderAddress.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderAddressEnabled", "0")
        txtFilterSenderAddress.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterSenderAddressText", "")
        theLineNumber = 16
        chkFilterTo.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterToEnabled", "0")
        txtFilterTo.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterToText", "")
        theLineNumber = 18
        chkPrintEmailWanted.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintEmailWanted", "0")
        chkPrintAttachmentsWanted.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintAttachmentsWanted", "0")
        txtPrintAttachmentsFilter.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterAttachmentsText", "")
        theLineNumber = 20
        ' The two filter options work as a pair, so when "only those" is not stored as True the
        ' "all emails" option is selected instead.
        optFilterOnlyThose.Checked = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FilterEnabled", "False")
        If optFilterOnlyThose.Checked = False Then
            optFilterAllEmails.Checked = True
        End If
        theLineNumber = 21
        ' Cleared before adding so that repeated loads do not duplicate the two status entries.
        cboPrintEmailStatus.ClearItems()
        cboPrintEmailStatus.AddItem("Successfully")
        cboPrintEmailStatus.AddItem("Unsuccessfully")

        theLineNumber = 22
        'Load up a list of folders to watch
        lstFolderName.ColumnHeaders = False
        lstFolderName.ExtendRightColumn = True

        lstFolderName.ClearItems()
        ' The entries are indexed 0 to count-1. A count of "0" skips the loop, and an index whose
        ' name or entry id is missing is skipped without shifting the others.
        count = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderCount", "0")
        theLineNumber = 24
        m_synchronizeFolderList = New Dictionary(Of String, CFolder)
        For i = 0 To count - 1
            theLineNumber = 26
            theFolderName = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderName" & CStr(i), "Not Found")
            If theFolderName <> "Not Found" Then
                EntryId = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderEntryId" & CStr(i), "Not Found")
                StoreId = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderStoreId" & CStr(i), "Not Found")
                FullPath = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderFullPath" & CStr(i), "Not Found")
                If EntryId <> "Not Found" Then
                    lstFolderName.AddItem(theFolderName)
                    theLineNumber = 28
                    a_folder = New CFolder
                    a_folder.Name = theFolderName
                    a_folder.StoreId = StoreId
                    a_folder.EntryId = EntryId
                    ' The check-and-fix pass runs only while m_CheckFolderList is set. A
                    ' successful load clears it at the end, so later loads skip this pass until
                    ' the flag is set again.
                    If m_CheckFolderList = True Then
                        If FullPath <> "Not Found" Then
                            Dim PropChanged As Boolean = False
                            Dim fix As New AutoPrint.CAutoPrint
                            ' A stored full path is needed for the check. When PropChanged comes
                            ' back True, the corrected ids on a_folder are written back under the
                            ' same index.
                            fix.CheckAndFixFolder(a_folder, PropChanged, FullPath)
                            If PropChanged = True Then
                                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderEntryId" & CStr(i), a_folder.EntryId)
                                SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FolderStoreId" & CStr(i), a_folder.StoreId)
                            End If
                            fix = Nothing
                        End If
                    End If
                    ' The key is built after any fix, so it uses the corrected ids. Dictionary.Add
                    ' throws on a duplicate "EntryId:StoreId", which sends control to EH with
                    ' marker 28 and ends the load there.
                    m_synchronizeFolderList.Add(a_folder.EntryId & ":" & a_folder.StoreId, a_folder)
                    a_folder = Nothing
                End If
            End If
        Next i

        theLineNumber = 32


        theLineNumber = 40
        ' A missing value defaults to True, so both page-layout boxes start checked on a first
        ' run.
        theBoxChecked = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "FitToResize", CStr(True))
        If theBoxChecked = True Then
            chkFitToResize.CheckState = CheckState.Checked
        Else
            chkFitToResize.CheckState = CheckState.Unchecked
        End If
        theLineNumber = 42
        theBoxChecked = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "CenterPage", CStr(True))
        If theBoxChecked = True Then
            chkCenterPage.CheckState = CheckState.Checked
        Else
            chkCenterPage.CheckState = CheckState.Unchecked
        End If

        theLineNumber = 46
        ' Marking as read defaults to checked, while the other options here default to unchecked.
        ' The pause defaults to 3 seconds.
        chkMarkAsReadWanted.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "MarkAsReadWanted", "1")
        chkRemoveEmailHeaderWanted.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "RemoveEmailHeaderWanted", "0")
        chkPageNumbersWanted.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PageNumbersWanted", "0")
        chkIncludeAccountNameWanted.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "IncludeAccountNameWanted", "0")
        txtPauseForSeconds.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PauseForSeconds", "3")
        grpPDFOptions.Visible = True

        theLineNumber = 48

        ' The saved TempPath is shown; the current temp folder when none is saved.
        theTempPath = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TempPath", CYSUtil.YSUtil_GetTempFolderPath())
        ' Writing the value back stores the temp-folder default, so TempPath exists in settings
        ' after the first load even if Apply is never run.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "TempPath", theTempPath)

        theLineNumber = 52
        txtSaveFolder.Text = theTempPath
        theLineNumber = 54
        lblFolderProgress.Visible = False
        lblMailProgress.Visible = False
        ' Compared as a Boolean through Option Strict Off conversion. With no stored value the
        ' default "True" selects "print everything".
        If GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowPrintEverything", "True") = True Then
            optPrintNowPrintEverything.Checked = True
        Else
            optPrintNowObeySettings.Checked = True
        End If

        theLineNumber = 56
        'Load up a list of folders to print now
        lstPrintNowFolderName.ColumnHeaders = False
        lstPrintNowFolderName.ExtendRightColumn = True

        lstPrintNowFolderName.ClearItems()
        ' Built like the watched list, with the same key format and the same effect of a duplicate
        ' key, but these folders are never checked or fixed.
        count = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderCount", "0")
        theLineNumber = 58
        m_printNowFolderList = New Dictionary(Of String, CFolder)
        For i = 0 To count - 1
            theLineNumber = 60
            theFolderName = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderName" & CStr(i), "Not Found")
            If theFolderName <> "Not Found" Then
                EntryId = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderEntryId" & CStr(i), "Not Found")
                StoreId = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowFolderStoreId" & CStr(i), "Not Found")
                If EntryId <> "Not Found" Then
                    lstPrintNowFolderName.AddItem(theFolderName)
                    theLineNumber = 62
                    a_folder = New CFolder
                    a_folder.Name = theFolderName
                    a_folder.StoreId = StoreId
                    a_folder.EntryId = EntryId
                    m_printNowFolderList.Add(a_folder.EntryId & ":" & a_folder.StoreId, a_folder)
                    a_folder = Nothing
                End If
            End If
        Next i

        txtExceptionsList.Text = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ExceptionsList", "")
        chkPrintWithOutlook.CheckState = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintWithOutlook", 0)

        ' Always opens on the first tab.
        vsIndexTab1.SelectedIndex = 0
        ' Cleared only here, at the end of a load that has no error, so the folder check is not
        ' repeated on later loads.
        m_CheckFolderList = False

        ' Keeps the normal path from falling into the error handler below.
        Exit Sub
EH:
        ' The message shows the last marker reached and the error description, so a failure report
        ' shows which group of settings was being loaded.
        Dim theProb As String = "Error occurred at line " & CStr(theLineNumber) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(theProb, , "AutoPrint.LoadValues")
    End Sub

    ''' <summary>
    ''' Acts only on "ResetHelpText", which clears m_lastHotHelp. Every message, known or not, is
    ''' answered "ok".
    ''' </summary>
    Public Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String Implements IModulePropAPI.SendPropMessage
        If theMessage = "ResetHelpText" Then m_lastHotHelp = ""
        Return "ok"
    End Function

    ''' <summary>
    ''' Resolves an Outlook folder from stored ids through the host's Outlook application, returning
    ''' Nothing when neither lookup finds it.
    ''' </summary>
    Private Function GetOutlookFolder(ByRef EntryId As String, ByRef StoreId As String) As Microsoft.Office.Interop.Outlook.MAPIFolder
        ' With Resume Next, a failed first lookup leaves the folder Nothing, so the
        ' store-qualified lookup below is tried next.
        On Error Resume Next
        Dim theOutlookFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim theOutlookApp As Microsoft.Office.Interop.Outlook.Application

        theOutlookApp = m_host.OutlookApplication
        Dim theOutlookNamespace As Microsoft.Office.Interop.Outlook.NameSpace = theOutlookApp.GetNamespace("MAPI")
        theOutlookFolder = theOutlookNamespace.GetFolderFromID(EntryId)
        If theOutlookFolder Is Nothing Then
            ' The second try passes the store id too, for folders the entry id alone does not
            ' find.
            theOutlookFolder = theOutlookNamespace.GetFolderFromID(EntryId, StoreId)
        End If
        ' Clears any error raised by the lookups so it does not reach the caller through Err.
        Err.Clear()
        GetOutlookFolder = theOutlookFolder
        theOutlookFolder = Nothing
        theOutlookNamespace = Nothing
        theOutlookApp = Nothing
    End Function

    ''' <summary>
    ''' Only sets m_cancelWanted; the click itself halts nothing in this handler.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_cancelWanted = True
    End Sub

End Class
