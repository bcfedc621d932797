Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml
Imports ElnetoShared
Imports ElnetoShared.CYSUtil
Imports Microsoft.Office.Interop

Namespace Global.AutoPrint

    ''' <summary>
    ''' Prints one Outlook item as the settings under profile\AutoPrint say, and finds again a
    ''' watched folder whose IDs Outlook changed.
    ''' </summary>
    Public Class CAutoPrint
        Private Const m_section As String = "AutoPrint"
        Private Const m_friendlyName As String = "Auto Print"

        ''' <summary>
        ''' When folder's EntryId and StoreId no longer find it, looks it up by its saved path
        ''' ("\\Store\Inbox\Sub"), puts the IDs it has now on folder and sets changed.
        ''' </summary>
        Public Sub CheckAndFixFolder(ByVal folder As CFolder, ByRef changed As Boolean, ByVal fullPath As String)
            On Error GoTo EH
            Dim l_line As Integer = 2
            Dim l_session As Outlook.NameSpace
            Dim l_found As Outlook.MAPIFolder
            Dim l_parts() As String
            Dim i As Integer

            changed = False
            l_session = New Outlook.Application().GetNamespace("MAPI")
            l_line = 4
            If FindFolderById(l_session, folder.EntryId, folder.StoreId) IsNot Nothing Then Exit Sub

            l_line = 6
            WriteToLog("CheckAndFixFolder", "Folder " & folder.Name & " not found by its IDs, looking for " & fullPath)
            l_parts = fullPath.TrimStart("\"c).Split("\"c)
            l_found = FindChild(l_session.Folders, l_parts(0))
            For i = 1 To l_parts.Length - 1
                If l_found Is Nothing Then Exit For
                l_found = FindChild(l_found.Folders, l_parts(i))
            Next

            l_line = 8
            If l_found Is Nothing Then
                WriteToLog("CheckAndFixFolder", "Folder " & fullPath & " not found")
                Exit Sub
            End If
            folder.EntryId = l_found.EntryID
            folder.StoreId = l_found.StoreID
            changed = True
            WriteToLog("CheckAndFixFolder", "Folder " & fullPath & " found with new IDs")
            Exit Sub
EH:
            YSUtil_MsgBox("Error occurred at line " & l_line & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.CheckAndFixFolder")
        End Sub

        ''' <summary>
        ''' Prints the item: nothing when it does not pass the filters (True, itemsPrinted False);
        ''' else the e-mail and its matching attachments as the settings ask. With "print
        ''' everything" the filters and What To Print are left aside: the e-mail and every
        ''' attachment not in the Exceptions list. itemsPrinted is True when something was
        ''' printed; False comes back when a step failed.
        ''' </summary>
        Public Function Print(ByVal item As Object, ByRef itemsPrinted As Boolean) As Boolean
            On Error GoTo EH
            Dim l_line As Integer = 2
            Dim l_title As String = YSUtil_GetAppTitle()
            Dim l_tempPath As String
            Dim l_attachment As Object
            Dim l_fileName As String
            Dim l_saved As String
            Dim l_everything As Boolean
            Dim i As Integer

            itemsPrinted = False
            l_tempPath = GetSetting(l_title, m_section, "TempPath", "")
            If l_tempPath = "" Or l_tempPath = "\" Then l_tempPath = YSUtil_GetTempFolderPath()
            l_tempPath = LocalPath(YSUtil_FixPath(l_tempPath))
            YSUtil_MakeFullPath(l_tempPath)

            l_line = 4
            l_everything = CBool(GetSetting(l_title, m_section, "PrintNowPrintEverything", "True"))
            If Not l_everything Then
                If Not PassesFilters(item) Then
                    WriteToLog("Print", "Email did not pass filters: " & item.Subject)
                    Return True
                End If
            End If

            l_line = 6
            If l_everything Or CInt(GetSetting(l_title, m_section, "PrintEmailWanted", "0")) <> 0 Then
                If CInt(GetSetting(l_title, m_section, "PrintWithOutlook", "0")) <> 0 Then
                    l_line = 8
                    WriteToLog("Print", "Printing email with Outlook: " & item.Subject)
                    item.PrintOut()
                Else
                    l_line = 10
                    l_saved = l_tempPath & UniqueName(YSUtil_MakeValidFileName(item.Subject & "") & ".htm")
                    File.WriteAllText(l_saved, EmailAsHtml(item), Encoding.UTF8)
                    If Not HandToPrintHelper(l_saved) Then Return False
                End If
                itemsPrinted = True
            End If

            l_line = 12
            If l_everything Or CInt(GetSetting(l_title, m_section, "PrintAttachmentsWanted", "0")) <> 0 Then
                For i = 1 To item.Attachments.Count
                    l_attachment = item.Attachments.Item(i)
                    l_fileName = l_attachment.FileName
                    If (l_everything Or MatchesAnyPattern(l_fileName, GetSetting(l_title, m_section, "FilterAttachmentsText", "*.*"))) And
                            Not MatchesAnyPattern(l_fileName, GetSetting(l_title, m_section, "ExceptionsList", "")) Then
                        l_line = 14
                        l_saved = l_tempPath & UniqueName(YSUtil_MakeValidFileName(l_fileName))
                        l_attachment.SaveAsFile(l_saved)
                        l_line = 16
                        If Not HandToPrintHelper(l_saved) Then Return False
                        itemsPrinted = True
                    Else
                        WriteToLog("Print", "Attachment skipped: " & l_fileName)
                    End If
                    l_attachment = Nothing
                Next
            End If
            Return True
EH:
            YSUtil_MsgBox("Error occurred at line " & l_line & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.Print")
            Return False
        End Function

        ''' <summary>
        ''' False when "Only those which match" is on and a checked filter (subject, sender name,
        ''' sender address, To) does not match.
        ''' </summary>
        Private Function PassesFilters(ByVal item As Object) As Boolean
            Dim l_title As String = YSUtil_GetAppTitle()
            If Not CBool(GetSetting(l_title, m_section, "FilterEnabled", "False")) Then Return True
            If Not FilterMatches("FilterSubject", item.Subject & "") Then Return False
            If Not FilterMatches("FilterSender", item.SenderName & "") Then Return False
            If Not FilterMatches("FilterSenderAddress", item.SenderEmailAddress & "") Then Return False
            If Not FilterMatches("FilterTo", item.To & "") Then Return False
            Return True
        End Function

        ''' <summary>True when the filter is off, or its text matches the value or one of its "; " parts.</summary>
        Private Function FilterMatches(ByVal filterName As String, ByVal value As String) As Boolean
            Dim l_title As String = YSUtil_GetAppTitle()
            If CInt(GetSetting(l_title, m_section, filterName & "Enabled", "0")) = 0 Then Return True
            Dim l_pattern As String = GetSetting(l_title, m_section, filterName & "Text", "")
            If MatchesPattern(value, l_pattern) Then Return True
            For Each l_part As String In value.Split(";"c)
                If MatchesPattern(l_part.Trim, l_pattern) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The whole value against the pattern, ignoring case: in quotes, the text exactly;
        ''' otherwise * stands for any characters and ? for one.
        ''' </summary>
        Private Shared Function MatchesPattern(ByVal value As String, ByVal pattern As String) As Boolean
            pattern = pattern.Trim
            If pattern.Length >= 2 AndAlso pattern.StartsWith("""") AndAlso pattern.EndsWith("""") Then
                Return String.Equals(value, pattern.Substring(1, pattern.Length - 2), StringComparison.OrdinalIgnoreCase)
            End If
            If pattern = "*.*" Then pattern = "*"
            Dim l_regex As String = "^" & RegularExpressions.Regex.Escape(pattern).Replace("\*", ".*").Replace("\?", ".") & "$"
            Return RegularExpressions.Regex.IsMatch(value, l_regex, RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.Singleline)
        End Function

        ''' <summary>True when the name matches one of the ";"-separated patterns.</summary>
        Private Shared Function MatchesAnyPattern(ByVal name As String, ByVal patterns As String) As Boolean
            For Each l_pattern As String In patterns.Split(";"c)
                If l_pattern.Trim <> "" AndAlso MatchesPattern(name, l_pattern) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The e-mail as an HTML page: the owner's name, the header, the body.</summary>
        Private Function EmailAsHtml(ByVal item As Object) As String
            Dim l_title As String = YSUtil_GetAppTitle()
            Dim l_html As New StringBuilder
            l_html.Append("<html><head><meta charset=""utf-8""><title>" & Html(item.Subject) & "</title></head><body>")
            If CInt(GetSetting(l_title, m_section, "IncludeAccountNameWanted", "0")) <> 0 Then
                l_html.Append("<h3>" & Html(New Outlook.Application().GetNamespace("MAPI").CurrentUser.Name) & "</h3>")
            End If
            If CInt(GetSetting(l_title, m_section, "RemoveEmailHeaderWanted", "0")) = 0 Then
                l_html.Append("<table>")
                l_html.Append("<tr><td><b>From:</b></td><td>" & Html(item.SenderName & " <" & item.SenderEmailAddress & ">") & "</td></tr>")
                l_html.Append("<tr><td><b>Sent:</b></td><td>" & Html(CDate(item.ReceivedTime).ToString("F")) & "</td></tr>")
                l_html.Append("<tr><td><b>To:</b></td><td>" & Html(item.To) & "</td></tr>")
                l_html.Append("<tr><td><b>Subject:</b></td><td>" & Html(item.Subject) & "</td></tr>")
                l_html.Append("</table><hr>")
            End If
            l_html.Append("<pre style=""white-space: pre-wrap"">" & Html(item.Body) & "</pre></body></html>")
            Return l_html.ToString
        End Function

        Private Shared Function Html(ByVal text As Object) As String
            Return Net.WebUtility.HtmlEncode(text & "")
        End Function

        ''' <summary>
        ''' Writes a request for the file, runs PrintHelperEx (built beside this library) on it,
        ''' waits for it and pauses PauseForSeconds. False when it failed: it ended with an error
        ''' code, kept its request, or logged an error.
        ''' </summary>
        Private Function HandToPrintHelper(ByVal fileToPrint As String) As Boolean
            On Error GoTo EH
            Dim l_line As Integer = 2
            Dim l_title As String = YSUtil_GetAppTitle()
            Dim l_request As String
            Dim l_logFile As String
            Dim l_logStart As Long
            Dim l_newLog As String = ""
            Dim l_exe As String
            Dim l_start As ProcessStartInfo
            Dim l_ok As Boolean = True

            l_request = Path.Combine(Path.GetDirectoryName(fileToPrint), "AutoPrintRequest_" & Guid.NewGuid.ToString("N") & ".xml")
            Dim l_settings As New XmlWriterSettings With {.Indent = True}
            Using l_writer As XmlWriter = XmlWriter.Create(l_request, l_settings)
                l_writer.WriteStartElement("PrintRequest")
                l_writer.WriteElementString("Section", m_section)
                l_writer.WriteElementString("FriendlyName", m_friendlyName)
                l_writer.WriteElementString("PrintStyle", GetSetting(l_title, m_section, "PrintStyle", "BuiltIn"))
                l_writer.WriteElementString("PDF_DPI", GetSetting(l_title, m_section, "PDF_DPI", "200"))
                l_writer.WriteElementString("Password", "")
                l_writer.WriteElementString("FileToPrint", fileToPrint)
                l_writer.WriteEndElement()
            End Using

            l_line = 4
            l_logFile = LocalPath(YSUtil_GetAppDataFolder(False) & "ElnetoLog.txt")
            If File.Exists(l_logFile) Then l_logStart = New FileInfo(l_logFile).Length
            ' CodeBase names where the library was loaded from, also when the host runs a shadow copy.
            l_exe = Path.Combine(Path.GetDirectoryName(New Uri(GetType(CAutoPrint).Assembly.CodeBase).LocalPath), "PrintHelperEx.exe")
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                l_start = New ProcessStartInfo(l_exe, """" & l_request & """")
            Else
                l_start = New ProcessStartInfo("mono", """" & l_exe & """ """ & l_request & """")
            End If
            l_start.UseShellExecute = False
            WriteToLog("HandToPrintHelper", "Printing " & fileToPrint & " through " & l_request)

            l_line = 6
            Using l_run As Process = Process.Start(l_start)
                l_run.WaitForExit()
                If l_run.ExitCode <> 0 Then l_ok = False
            End Using

            l_line = 8
            If File.Exists(l_logFile) Then
                Using l_log As New FileStream(l_logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    l_log.Seek(Math.Min(l_logStart, l_log.Length), SeekOrigin.Begin)
                    l_newLog = New StreamReader(l_log).ReadToEnd()
                End Using
            End If
            If LogShowsError(l_newLog, l_request, fileToPrint) Then l_ok = False
            If File.Exists(l_request) Then l_ok = False
            If Not l_ok Then
                YSUtil_MsgBox("PrintHelperEx failed to print " & fileToPrint & " (see its entries in the log)", MsgBoxStyle.OkOnly, "AutoPrint.HandToPrintHelper")
                Return False
            End If

            l_line = 10
            Threading.Thread.Sleep(1000 * CInt(Val(GetSetting(l_title, m_section, "PauseForSeconds", "3"))))
            Return True
EH:
            YSUtil_MsgBox("Error occurred at line " & l_line & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.HandToPrintHelper")
            Return False
        End Function

        ''' <summary>
        ''' Whether PrintHelperEx logged an error in these log lines: one naming the file or the
        ''' request, or any while no other PrintHelperEx run shows in them (runs share the log).
        ''' </summary>
        Private Shared Function LogShowsError(ByVal newLog As String, ByVal request As String, ByVal fileToPrint As String) As Boolean
            Dim l_entries = newLog.Split(ControlChars.Lf).Select(Function(l) l.TrimEnd(ControlChars.Cr).Split(ControlChars.Tab)).
                Where(Function(f) f.Length >= 5 AndAlso f(1) = "PrintHelperEx").ToList
            Dim l_otherRuns As Boolean = l_entries.Any(Function(f) (f(4).StartsWith("Loading request at ") Or f(4).StartsWith("Deleted file ")) And Not f(4).EndsWith(request))
            Return l_entries.Any(Function(f) f(3) = "ERROR" And (Not l_otherRuns Or f(4).Contains(Path.GetFileName(fileToPrint)) Or f(4).Contains(request)))
        End Function

        ''' <summary>The folder these IDs find, or Nothing (Outlook raises an error when there is none).</summary>
        Private Shared Function FindFolderById(ByVal session As Outlook.NameSpace, ByVal entryId As String, ByVal storeId As String) As Outlook.MAPIFolder
            Try
                Return session.GetFolderFromID(entryId, storeId)
            Catch
                Return Nothing
            End Try
        End Function

        Private Shared Function FindChild(ByVal folders As Outlook.Folders, ByVal name As String) As Outlook.MAPIFolder
            For Each l_folder As Outlook.MAPIFolder In folders
                If String.Equals(l_folder.Name, name, StringComparison.OrdinalIgnoreCase) Then Return l_folder
            Next
            Return Nothing
        End Function

        ''' <summary>The name with a short unique prefix, so that two attachments of one name do not meet.</summary>
        Private Shared Function UniqueName(ByVal fileName As String) As String
            Return Guid.NewGuid.ToString("N").Substring(0, 8) & "_" & fileName
        End Function

        ''' <summary>The programs' backslash paths with this system's separator.</summary>
        Private Shared Function LocalPath(ByVal thePath As String) As String
            If Path.DirectorySeparatorChar = "\"c Then Return thePath
            Return thePath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        Private Sub WriteToLog(ByVal functionName As String, ByVal msg As String)
            Dim oLog As New CLog
            oLog.SaveMessage("AutoPrint.CAutoPrint", functionName, msg, False)
            oLog = Nothing
        End Sub
    End Class
End Namespace
