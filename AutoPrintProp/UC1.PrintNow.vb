' Prints mail from a list of Outlook folders and tags each item according to the result. Each
' folder's items are sorted by received time, oldest first, and every item that is not a storage
' item goes to CAutoPrint.Print. The item then gets a success or failure category and a read
' state, both taken from saved settings. While a run is active, Cancel is enabled and Print Now is
' disabled, and m_cancelWanted is checked before each item. The other two routines send context
' help for the control under the mouse to the host, together with the current error state.
Imports System.Runtime.InteropServices
Imports ElnetoShared
Imports ElnetoShared.CYSUtil
Imports ElnetoShared.CFolder
Imports AutoPrint.CAutoPrint
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop
Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements ElnetoInterfaceEngine.IModulePropAPI

    Private Function PrintNow() As Boolean
        Dim l_folder As ElnetoShared.CFolder
        Dim l_myFolder As MAPIFolder
        Dim l_items As Items
        Dim l_item
        Dim l_itemsPrinted As Boolean
        Dim l_itemsPrintedSuccess As Boolean
        Dim l_categoryValue As String
        Dim l_keyValuePair As KeyValuePair(Of String, ElnetoShared.CFolder)
        Dim l_markAsReadWanted As Integer
        Dim l_filterResult As String
        Dim l_itemIndex As Integer
        Dim l_folderIndex As Integer

        Dim l_resultMessage As String = String.Empty
        ' Any runtime error jumps to errHandler, which reports l_line. l_line is a marker for
        ' where the error happened, so give any new risky step its own value.
        On Error GoTo errHandler

        cmdCancel.Enabled = True
        cmdPrintNow.Enabled = False
        m_cancelWanted = False

        ' The marker values are not sequential (11, 110, 112, 12), so they only identify places in
        ' the code and do not show order.
        Dim l_line As Integer = 2
        ' This only logs and does not stop the run.
        If m_host.OutlookApplication Is Nothing Then
            WriteToLog("PrintNow", "Error occurred (E): olApp is Nothing")
        End If

        Dim l_printEverything As Boolean = CBool(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintNowPrintEverything", CStr(True)))

        l_line = 4
        lblFolderProgress.Visible = True
        lblMailProgress.Visible = True

        For Each l_keyValuePair In m_printNowFolderList
            ' l_folderIndex starts at zero, so the third of five folders shows "Folder 3 of 5".
            lblFolderProgress.Text = "Folder " & CStr(l_folderIndex + 1) & " of " & CStr(m_printNowFolderList.Count)
            lblFolderProgress.Refresh()

            l_line = 6
            l_folder = l_keyValuePair.Value

            l_line = 10
            ' A folder that cannot be resolved is skipped without a message, but l_folderIndex
            ' still goes up further down.
            l_myFolder = GetOutlookFolder(l_folder.EntryId, l_folder.StoreId)
            If l_myFolder IsNot Nothing Then
                l_line = 11
                l_items = l_myFolder.Items

                l_line = 110
                If l_items IsNot Nothing Then

                    If l_items.Count > 0 Then
                        l_line = 112
                        ' Items is 1-based, so the loop below runs from 1 to Count.
                        l_items.Sort("[ReceivedTime]", False) 'sorted ascending order

                        l_line = 114

                        For l_itemIndex = 1 To l_items.Count
                            ' Resetting this stops a skipped storage item from taking on the
                            ' previous item's success.
                            l_itemsPrintedSuccess = False
                            l_line = 12
                            lblMailProgress.Text = "Printing item " & CStr(l_itemIndex) & " of " & CStr(l_items.Count)
                            lblMailProgress.Refresh()
                            ' Exit For leaves only this item loop. The flag stays True, so every
                            ' later folder also exits at its first item, and the method then
                            ' returns True as if finished.
                            If m_cancelWanted Then
                                Exit For
                            End If

                            l_item = l_items.Item(l_itemIndex)
                            ' Storage items are left out of printing and tagging entirely.
                            l_filterResult = OutlookTypeName(l_item)
                            If l_filterResult <> "StorageItem" Then
                                l_line = 14
                                Dim l_autoPrint As New AutoPrint.CAutoPrint

                                l_itemsPrintedSuccess = l_autoPrint.Print(l_item, l_itemsPrinted)
                                l_autoPrint = Nothing
                                ' DoEvents lets a Cancel click be handled between items, which is
                                ' how m_cancelWanted can become True during the run.
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            ' Three outcomes: printed, failed, or succeeded but skipped by the
                            ' filters, which leaves the item untouched, as a storage item is left.
                            If l_itemsPrintedSuccess And l_itemsPrinted Then
                                l_categoryValue = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintSuccessCategory", "(none)")
                                WriteToLog("PrintNow", "MarkEmailCategoryValue: " & l_categoryValue)
                                ' Categories is one delimited string, so Contains is a substring
                                ' test and the assignment below replaces any existing categories.
                                ' "(none)" means no success category is configured.
                                If l_categoryValue <> "(none)" Then
                                    If l_item.Categories.Contains(l_categoryValue) Then
                                        WriteToLog("PrintNow", "Category found : " & l_categoryValue)
                                    Else
                                        l_item.Categories = l_categoryValue
                                    End If
                                End If

                                WriteToLog("PrintNow", "Checking 'mark email as read'")
                                ' The setting is converted with CInt, and any nonzero value marks
                                ' the item read. The default is 1. A value that is not numeric
                                ' raises an error that goes to errHandler.
                                l_markAsReadWanted = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "MarkAsReadWanted", CStr(1)))
                                WriteToLog("PrintNow", "MarkAsReadWanted: " & CStr(l_markAsReadWanted))
                                If l_markAsReadWanted Then
                                    WriteToLog("PrintNow", "Setting email to 'Read'")
                                    l_item.UnRead = False
                                End If
                                ' Save writes the category and read changes back to the store.
                                ' Without it they would be lost.
                                l_item.Save()
                            ElseIf Not l_itemsPrintedSuccess And l_filterResult <> "StorageItem" Then
                                l_categoryValue = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintFailureCategory", "(none)")
                                If l_categoryValue <> "(none)" Then
                                    If l_item.Categories.Contains(l_categoryValue) Then
                                        WriteToLog("PrintNow", "Category found : " & l_categoryValue)
                                    Else
                                        l_item.Categories = l_categoryValue
                                    End If
                                End If
                                ' This logs the failure category, or "(none)" if none is set,
                                ' after it has been applied.
                                WriteToLog("PrintNow", "MarkEmailCategoryValue: " & l_categoryValue)
                                ' Failed mail is set back to unread so it stays visible, and it is
                                ' saved with its category.
                                If l_item.unread = False Then
                                    WriteToLog("PrintNow", "Failed to print so setting email to 'Unread'")
                                    l_item.UnRead = True
                                End If
                                l_item.Save()
                            ElseIf l_itemsPrintedSuccess And Not l_itemsPrinted Then
                                ' Items that passed printing but were filtered out are logged and
                                ' not saved.
                                WriteToLog("YSItemEvent", "Email did not pass filters")
                            End If
                            ' The item reference is released on every pass, whatever branch ran.
                            l_item = Nothing
                        Next
                    End If
                End If
                l_items = Nothing
            End If
            l_myFolder = Nothing
            l_folder = Nothing
            l_folderIndex = l_folderIndex + 1
        Next
        cmdCancel.Enabled = False
        cmdPrintNow.Enabled = True
        lblFolderProgress.Visible = False
        lblMailProgress.Text = "Done."
        lblMailProgress.Refresh()
        System.Windows.Forms.Application.DoEvents()
        ' The result is True on normal completion and also after a cancel.
        Return True

errHandler:
        cmdCancel.Enabled = False
        cmdPrintNow.Enabled = True
        ' The message includes the l_line marker. The folder progress label stays visible on this
        ' path.
        YSUtil_MsgBox("Error occurred at line " & l_line & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.PrintNow")
        Err.Clear()
        Return False
    End Function
    ''' <summary>
    ''' Clears the error state and resets the help, so the host receives empty help text with an
    ''' empty error state.
    ''' </summary>
    Private Sub RefreshErrorState()
        m_errorState = ""
        HandleMouseMove("")
    End Sub
    ''' <summary>
    ''' Help text is looked up only when the control name changes, so moving over the same control
    ''' again does not trigger another lookup. An empty name clears the cache, so the next control
    ''' is always fetched again. Nothing happens when m_host is Nothing.
    ''' </summary>
    Private Sub HandleMouseMove(ByRef theControlName As String)
        Dim l_newHotHelp As String = ""

        If m_host IsNot Nothing Then
            If theControlName = "" Then
                m_lastHotHelp = ""
                m_host.SetHotHelp(l_newHotHelp, m_errorState) 'get the initial instructions
            Else
                If m_lastHotHelp <> theControlName Then
                    m_lastHotHelp = theControlName
                    l_newHotHelp = YSUtil_GetHelpForControl(m_helpTexts, theControlName)
                    m_host.SetHotHelp(l_newHotHelp, m_errorState)
                End If
            End If
        End If
    End Sub
End Class
