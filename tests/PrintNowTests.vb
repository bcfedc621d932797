Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Windows.Forms
Imports AutoPrintProp
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' JOBS A5 (watched folders), A6 (Print Now folders), A7 (Print Now) and A1's folder repair: the
''' property page UC1 driven in this process with the Outlook stand-in reading a store made here,
''' PrintHelperEx started by CAutoPrint as the add-in starts it, and the printer's PDFs read back.
''' </summary>
Public Class PrintNowTests
    ''' <summary>
    ''' Settings section that every SetSetting, GetSetting and DeleteSetting call here uses, always
    ''' under Profile, so the page and CAutoPrint read what the tests write.
    ''' </summary>
    Private Const Section As String = "AutoPrint"
    ''' <summary>
    ''' Name of the top folder: it is a directory under m_store, and FolderByPath walks from it,
    ''' which is why every picker path begins "\\Personal Folders".
    ''' </summary>
    Private Const Store As String = "Personal Folders"
    ''' <summary>
    ''' A fresh work directory for each test, exported as OUTLOOK_STORE; the tests then expect the
    ''' folders made under it to show up through the Outlook namespace.
    ''' </summary>
    Private ReadOnly m_store As String
    ''' <summary>
    ''' The work directory's name without "eltest-". It goes into subjects and attachment names so
    ''' that log lines, print-out lines and printed PDFs left by other runs are never matched.
    ''' </summary>
    Private ReadOnly m_token As String

    ''' <summary>The host object handed to SetHost: Outlook, and the hot help it was sent.</summary>
    Public Class TestHost
        ''' <summary>
        ''' Each TestHost makes its own Outlook.Application when it is constructed, so the page gets
        ''' an application that reads the store set in OUTLOOK_STORE.
        ''' </summary>
        Public ReadOnly Property OutlookApplication As New Outlook.Application
        Public Property LastHelp As String

        ''' <summary>
        ''' Keeps only the help text so tests can check what the page sent; the error state is
        ''' ignored.
        ''' </summary>
        Public Sub SetHotHelp(ByRef theHelpText As String, ByRef theErrorState As String)
            LastHelp = theHelpText
        End Sub
    End Class

    ''' <summary>What the folder picker showed when the test answered it.</summary>
    Public Class PickerSeen
        Public Shown As Boolean
        Public HelpText As String
        Public CheckBoxes As Boolean
        ''' <summary>
        ''' Names of the tree nodes that were ticked, or selected when the tree has no check boxes,
        ''' before the test changed anything. Node names are folder paths, so this shows which
        ''' folders the page marked as already chosen.
        ''' </summary>
        Public Marked As New List(Of String)
    End Class

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from an empty settings
    ''' section and its own store directory.
    ''' </summary>
    Public Sub New()
        UseProfile()
        ' Settings from an earlier test are dropped. DeleteSetting throws when the section does
        ' not exist yet, which the empty Catch absorbs.
        Try
            DeleteSetting(Profile, Section)
        Catch
        End Try
        m_store = NewWorkDir()
        m_token = Path.GetFileName(m_store).Replace("eltest-", "")
        ' Set before any Outlook.Application is created in this test, so every later lookup sees
        ' this store.
        Environment.SetEnvironmentVariable("OUTLOOK_STORE", m_store)
        ' Creating Inbox\Reports and Inbox\Invoices also creates Inbox as their parent; the tests
        ' treat these three as the folders the store holds.
        Directory.CreateDirectory(FolderDir("Inbox", "Reports"))
        Directory.CreateDirectory(FolderDir("Inbox", "Invoices"))
        ' Base settings shared by every test; each test overrides only the keys it needs.
        SetSetting(Section, "PauseForSeconds", "0")
        SetSetting(Section, "PrintStyle", "Basic")
        SetSetting(Section, "PDF_DPI", "200")
    End Sub

#Region "The Outlook stand-in and CAutoPrint on their own"

    ''' <summary>
    ''' Each row gives a pattern, a subject and whether the mail should print. "?" stands for one
    ''' character, so "Weekly report ?" takes "5" but not "55". Quotes demand the whole subject, so
    ''' "Weekly report 5" fails. A bare word must also match the whole subject, so "report" fails
    ''' against "Weekly report".
    ''' </summary>
    <Theory>
    <InlineData("*report*", "Weekly Report 5", True)>
    <InlineData("Weekly report ?", "Weekly report 5", True)>
    <InlineData("Weekly report ?", "Weekly report 55", False)>
    <InlineData("""Weekly report""", "Weekly report", True)>
    <InlineData("""Weekly report""", "Weekly report 5", False)>
    <InlineData("report", "Weekly report", False)>
    Public Sub TheSubjectFilterTakesWildcardsAndQuotes(ByVal pattern As String, ByVal subject As String, ByVal printed As Boolean)
        SetFilters(pattern)
        SetSetting(Section, "PrintEmailWanted", "1")
        SetSetting(Section, "PrintWithOutlook", "1")
        AddMail(FolderDir("Inbox"), "m", subject, "2026-12-01 10:00")
        ' Starts as the opposite of the expected value, so the second assert proves that Print
        ' wrote the flag rather than leaving it alone.
        Dim itemsPrinted As Boolean = Not printed
        ' Print returns True whether or not the filter lets the mail through; what it decided
        ' comes back through the ByRef flag. Items.Item is 1-based, as in Outlook's object model.
        Assert.True(New AutoPrint.CAutoPrint().Print(FolderByPath("Inbox").Items.Item(1), itemsPrinted))
        Assert.Equal(printed, itemsPrinted)
    End Sub

    <Fact>
    Public Sub EveryCheckedFilterMustMatchAndToMatchesOneOfItsRecipients()
        ' "*" lets any subject through, so only the sender, address and To filters decide.
        SetFilters("*")
        SetSetting(Section, "FilterSenderEnabled", "1")
        SetSetting(Section, "FilterSenderText", "alice*")
        SetSetting(Section, "FilterSenderAddressEnabled", "1")
        SetSetting(Section, "FilterSenderAddressText", "*@example.com")
        SetSetting(Section, "FilterToEnabled", "1")
        SetSetting(Section, "FilterToText", "carol@example.com")
        SetSetting(Section, "PrintEmailWanted", "1")
        SetSetting(Section, "PrintWithOutlook", "1")
        Dim mailDir As String = AddMail(FolderDir("Inbox"), "m", "Hello " & m_token, "2026-12-01 10:00")
        Dim itemsPrinted As Boolean
        Assert.True(New AutoPrint.CAutoPrint().Print(FolderByPath("Inbox").Items.Item(1), itemsPrinted))
        Assert.False(itemsPrinted)
        ' Adds carol as a second recipient directly in mail.txt. The next lookup reads the changed
        ' file, and To now matches one of the two recipients, which the semicolon separates.
        File.WriteAllText(Path.Combine(mailDir, "mail.txt"), File.ReadAllText(Path.Combine(mailDir, "mail.txt")).Replace("To: bob@example.com", "To: bob@example.com; carol@example.com"))
        Assert.True(New AutoPrint.CAutoPrint().Print(FolderByPath("Inbox").Items.Item(1), itemsPrinted))
        Assert.True(itemsPrinted)
        ' Exactly one print-out line carries this subject, which also shows that the first,
        ' filtered call printed nothing.
        Assert.Single(PrintOutLines(), Function(l) l.Contains("Hello " & m_token))
    End Sub

    <Fact>
    Public Sub TheBuiltInWayWritesTheEmailAsHtmlAndHandsItToPrintHelperEx()
        ' PrintWithOutlook 0 takes the built-in route: CAutoPrint writes the mail as HTML into
        ' TempPath and hands a request to PrintHelperEx.
        SetSetting(Section, "PrintNowPrintEverything", "True")
        SetSetting(Section, "PrintEmailWanted", "1")
        SetSetting(Section, "PrintWithOutlook", "0")
        SetSetting(Section, "IncludeAccountNameWanted", "1")
        SetSetting(Section, "PrintStyle", "Word")
        ' The account name that IncludeAccountNameWanted puts into the HTML; the assert below
        ' looks for it in the file.
        File.WriteAllText(Path.Combine(m_store, "owner.txt"), "Owner " & m_token)
        Dim temp As String = NewWorkDir()
        ' The trailing "/" is part of the path CAutoPrint builds file names from, and both the
        ' .htm and the request .xml land in temp.
        SetSetting(Section, "TempPath", temp & "/")
        AddMail(FolderDir("Inbox"), "m", "Html " & m_token, "2026-12-01 10:00")
        Dim itemsPrinted As Boolean
        Assert.True(New AutoPrint.CAutoPrint().Print(FolderByPath("Inbox").Items.Item(1), itemsPrinted))
        Assert.True(itemsPrinted)
        ' Single also checks that exactly one HTML file was written for the one mail.
        Dim html As String = File.ReadAllText(Directory.GetFiles(temp, "*.htm").Single)
        Assert.Contains("Owner " & m_token, html)
        Assert.Contains("alice@example.com", html)
        Assert.Contains("Body of Html " & m_token, html)
        ' The request was handed over and, the job done, deleted by PrintHelperEx.
        Assert.Empty(Directory.GetFiles(temp, "*.xml"))
        ' The PrintHelperEx log line shows that it loaded the request from this very folder.
        Assert.Contains("Loading request at " & temp, LogText())

        ' Second pass: with the header removed and the account name off, neither the sender
        ' address nor the owner text may appear, but the body must remain.
        SetSetting(Section, "RemoveEmailHeaderWanted", "1")
        SetSetting(Section, "IncludeAccountNameWanted", "0")
        ' Temp is emptied so that Single below picks the new HTML file rather than the one from
        ' the first pass.
        For Each f As String In Directory.GetFiles(temp)
            File.Delete(f)
        Next
        Assert.True(New AutoPrint.CAutoPrint().Print(FolderByPath("Inbox").Items.Item(1), itemsPrinted))
        html = File.ReadAllText(Directory.GetFiles(temp, "*.htm").Single)
        Assert.DoesNotContain("alice@example.com", html)
        Assert.DoesNotContain("Owner " & m_token, html)
        Assert.Contains("Body of Html " & m_token, html)
    End Sub

#End Region

#Region "A5, A6: the folder buttons"

    <Fact>
    Public Sub ChooseSingleFolderSavesTheWatchedFolder()
        OnUiThread(Sub()
                       Dim page As UC1 = OpenPage()
                       ' The picker must be armed before the click. The click returns only after
                       ' the picker has been answered, since the timer ticks in the picker's
                       ' message loop on this thread, and the asserts right after rely on that.
                       Dim seen As PickerSeen = AnswerPicker(True, "\\Personal Folders\Inbox\Reports")
                       ClickButton(page.cmdChooseSingleFolder)
                       Assert.True(seen.Shown)
                       Assert.False(seen.CheckBoxes)
                       Assert.Equal("Choose the Outlook folders to use.", seen.HelpText)
                       Dim reports As Outlook.MAPIFolder = FolderByPath("Inbox", "Reports")
                       ' A chosen folder is saved under index-suffixed keys: count, name, EntryID,
                       ' StoreID and full path, starting at 0.
                       Assert.Equal("1", Saved("FolderCount"))
                       Assert.Equal("Reports", Saved("FolderName0"))
                       Assert.Equal(reports.EntryID, Saved("FolderEntryId0"))
                       Assert.Equal(reports.StoreID, Saved("FolderStoreId0"))
                       Assert.Equal("\\Personal Folders\Inbox\Reports", Saved("FolderFullPath0"))
                       Assert.Equal({"Reports"}, ListOf(page.lstFolderName))
                       ' The page reports an unsaved change after a folder is picked.
                       Assert.True(page.Dirty)
                       ClosePage(page)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ChooseMultiFolderSavesSeveralAndMarksThoseChosenBefore()
        OnUiThread(Sub()
                       Dim page As UC1 = OpenPage()
                       ' A folder chosen first with the single-folder button lets the multi-folder
                       ' picker show whether it pre-ticks the earlier choice.
                       AnswerPicker(True, "\\Personal Folders\Inbox\Reports")
                       ClickButton(page.cmdChooseSingleFolder)

                       Dim seen As PickerSeen = AnswerPicker(True, "\\Personal Folders\Inbox\Reports", "\\Personal Folders\Inbox\Invoices")
                       ClickButton(page.cmdChooseMultiFolder)
                       Assert.True(seen.CheckBoxes)
                       ' Only Reports was ticked when the picker opened, so the page passes the
                       ' current watched folders in as already chosen.
                       Assert.Equal({"\\Personal Folders\Inbox\Reports"}, seen.Marked)
                       Assert.Equal("2", Saved("FolderCount"))
                       Dim names As String() = {Saved("FolderName0"), Saved("FolderName1")}
                       ' The saved order is not pinned, so the names are sorted before comparing;
                       ' the loop below matches each index by its name.
                       Assert.Equal({"Invoices", "Reports"}, names.OrderBy(Function(n) n).ToArray)
                       For i As Integer = 0 To 1
                           Dim folder As Outlook.MAPIFolder = FolderByPath("Inbox", Saved("FolderName" & i))
                           Assert.Equal(folder.EntryID, Saved("FolderEntryId" & i))
                           Assert.Equal(folder.StoreID, Saved("FolderStoreId" & i))
                           Assert.Equal(folder.FolderPath, Saved("FolderFullPath" & i))
                       Next
                       ' The list box shows the folders in the same order as the saved indexes.
                       Assert.Equal(names, ListOf(page.lstFolderName))
                       ClosePage(page)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CancellingThePickerLeavesTheFolders()
        OnUiThread(Sub()
                       Dim page As UC1 = OpenPage()
                       ' One watched folder (Reports) and one Print Now folder (Invoices) are set
                       ' up, so the cancelled pickers can be shown to leave both lists alone.
                       AnswerPicker(True, "\\Personal Folders\Inbox\Reports")
                       ClickButton(page.cmdChooseMultiFolder)
                       AnswerPicker(True, "\\Personal Folders\Inbox\Invoices")
                       ClickButton(page.cmdPrintNowChooseMultiFolder)

                       For Each button As Control In {page.cmdChooseSingleFolder, page.cmdChooseMultiFolder, page.cmdPrintNowChooseSingleFolder, page.cmdPrintNowChooseMultiFolder}
                           ' A new picker answer is armed for each button, because each timer
                           ' stops and is disposed after it answers one picker.
                           Dim seen As PickerSeen = AnswerPicker(False, "\\Personal Folders\Inbox")
                           ClickButton(button)
                           Assert.True(seen.Shown)
                       Next
                       ' After four cancelled pickers, both lists still hold only the folder
                       ' chosen before them.
                       Assert.Equal("1", Saved("FolderCount"))
                       Assert.Equal("Reports", Saved("FolderName0"))
                       Assert.Equal({"Reports"}, ListOf(page.lstFolderName))
                       Assert.Equal("1", Saved("PrintNowFolderCount"))
                       Assert.Equal("Invoices", Saved("PrintNowFolderName0"))
                       Assert.Equal({"Invoices"}, ListOf(page.lstPrintNowFolderName))
                       ClosePage(page)
                   End Sub)
    End Sub

    <Fact>
    Public Sub PrintNowFolderButtonsSaveTheirFolders()
        OnUiThread(Sub()
                       Dim page As UC1 = OpenPage()
                       AnswerPicker(True, "\\Personal Folders\Inbox\Reports")
                       ClickButton(page.cmdChooseSingleFolder)
                       Dim seen As PickerSeen = AnswerPicker(True, "\\Personal Folders\Inbox\Invoices")
                       ClickButton(page.cmdPrintNowChooseSingleFolder)
                       Assert.False(seen.CheckBoxes)
                       Dim invoices As Outlook.MAPIFolder = FolderByPath("Inbox", "Invoices")
                       Assert.Equal("1", Saved("PrintNowFolderCount"))
                       Assert.Equal("Invoices", Saved("PrintNowFolderName0"))
                       Assert.Equal(invoices.EntryID, Saved("PrintNowFolderEntryId0"))
                       Assert.Equal(invoices.StoreID, Saved("PrintNowFolderStoreId0"))
                       Assert.Equal({"Invoices"}, ListOf(page.lstPrintNowFolderName))

                       ' The store root itself is ticked too: a top-level folder can be chosen and
                       ' is saved under its own name, "Personal Folders".
                       seen = AnswerPicker(True, "\\Personal Folders\Inbox\Invoices", "\\Personal Folders\Inbox\Reports", "\\Personal Folders")
                       ClickButton(page.cmdPrintNowChooseMultiFolder)
                       Assert.True(seen.CheckBoxes)
                       ' Only Invoices is pre-ticked: the Print Now picker is fed from the Print
                       ' Now list, not the watched list.
                       Assert.Equal({"\\Personal Folders\Inbox\Invoices"}, seen.Marked)
                       Assert.Equal("3", Saved("PrintNowFolderCount"))
                       Dim names As String() = Enumerable.Range(0, 3).Select(Function(i) Saved("PrintNowFolderName" & i)).ToArray
                       Assert.Equal({"Invoices", "Personal Folders", "Reports"}, names.OrderBy(Function(n) n).ToArray)
                       ' The saved order is not fixed, so the index of Reports is found by its
                       ' name before its EntryID is checked.
                       Dim reportsAt As Integer = Array.IndexOf(names, "Reports")
                       Assert.Equal(FolderByPath("Inbox", "Reports").EntryID, Saved("PrintNowFolderEntryId" & reportsAt))
                       Assert.Equal(names, ListOf(page.lstPrintNowFolderName))
                       ' The watched folders were not touched.
                       Assert.Equal("1", Saved("FolderCount"))
                       ' The watched picker is opened and then cancelled. It still pre-ticks only
                       ' Reports, which shows the two lists are kept apart, and the cancel changes
                       ' nothing.
                       seen = AnswerPicker(False, "\\Personal Folders")
                       ClickButton(page.cmdChooseMultiFolder)
                       Assert.Equal({"\\Personal Folders\Inbox\Reports"}, seen.Marked)
                       ClosePage(page)
                   End Sub)
    End Sub

#End Region

#Region "A1: the repair of a watched folder"

    <Fact>
    Public Sub AWatchedFolderSavedWithOldIdsIsFoundByItsPathAndResaved()
        Dim reports As Outlook.MAPIFolder = FolderByPath("Inbox", "Reports")
        SetSetting(Section, "FolderCount", "1")
        SetSetting(Section, "FolderName0", "Reports")
        ' Stale IDs with a correct full path. The folder can then only be found by its path, which
        ' makes the page write the real IDs back.
        SetSetting(Section, "FolderEntryId0", "OLD-ENTRY-ID")
        SetSetting(Section, "FolderStoreId0", "OLD-STORE-ID")
        SetSetting(Section, "FolderFullPath0", reports.FolderPath)
        OnUiThread(Sub()
                       ' Opening the page is enough to trigger the lookup and the re-save; the
                       ' list still shows the folder's name.
                       Dim page As UC1 = OpenPage()
                       Assert.Equal({"Reports"}, ListOf(page.lstFolderName))
                       ClosePage(page)
                   End Sub)
        Assert.Equal(reports.EntryID, Saved("FolderEntryId0"))
        Assert.Equal(reports.StoreID, Saved("FolderStoreId0"))
        Assert.Contains("Folder \\Personal Folders\Inbox\Reports found with new IDs", LogText())
    End Sub

#End Region

#Region "A7: Print Now"

    <Fact>
    Public Sub PrintNowPrintsTheMatchingAttachmentsOfTheMailsThatPassOldestFirst()
        ' The start time filters the log and the printer output down to this test; the helpers
        ' allow a second's margin before it.
        Dim started As Date = Now
        ' The weekly mail carries a PDF, a ZIP that ExceptionsList drops, and a TXT that
        ' FilterAttachmentsText does not take, so only its PDF should be handed on.
        Dim weekly As String = AddMail(FolderDir("Inbox", "Reports"), "a-weekly", "Weekly report", "2026-12-02 09:00", "wk_" & m_token & ".pdf", "notes.zip", "readme.txt")
        Dim monthly As String = AddMail(FolderDir("Inbox", "Reports"), "b-monthly", "Monthly report", "2026-12-01 09:00", "mo_" & m_token & ".png")
        ' "Lunch" does not match "*report", so this mail and its PDF must be skipped.
        Dim lunch As String = AddMail(FolderDir("Inbox", "Reports"), "c-lunch", "Lunch", "2026-11-01 09:00", "lu_" & m_token & ".pdf")
        Dim invoice As String = AddMail(FolderDir("Inbox", "Invoices"), "a-invoice", "Invoice report", "2026-11-30 09:00", "in_" & m_token & ".pdf")
        SetPrintNowFolders("Reports", "Invoices")
        SetAttachmentPrinting()
        SetFilters("*report")

        ' False keeps the filters in force for this run.
        Dim labels As String() = RunPrintNow(False)
        Assert.Equal("Done.", labels(1))

        ' Oldest first in each folder, the folders in their order.
        Dim handed As List(Of String) = HandedToPrintHelper(started)
        ' Order follows the received time, not the directory name: b-monthly is older than
        ' a-weekly, so mo_ comes before wk_. Reports is finished before Invoices, giving in_ last.
        ' Each handed name has nine characters before the attachment's own name.
        Assert.Equal({"mo_", "wk_", "in_"}, handed.Select(Function(f) f.Substring(9, 3)).ToArray)
        Assert.Equal(1, PdfPageSizes(WaitForPrintedPdf("wk_" & m_token)).Count)
        Assert.Equal(1, PdfPageSizes(WaitForPrintedPdf("in_" & m_token)).Count)
        ' The success log line names the first file handed on, which ties the handing over to a
        ' finished print.
        Assert.Contains(LogText().Split(ControlChars.Lf), Function(l) l.Contains("Successfully printed") AndAlso l.Contains(handed(0)))
        ' The PNG is counted here rather than looked up by name, since an image job carries no
        ' title of its own.
        Assert.True(PrintedSince(started).Count >= 3, "three jobs reach the printer")
        Assert.Null(WaitForPrintedPdf("lu_" & m_token, 3))

        ' Printed mails get the success category and are marked read, because
        ' SetAttachmentPrinting turned MarkAsReadWanted on; the skipped mail keeps both as they
        ' were made.
        For Each printed As String In {weekly, monthly, invoice}
            Assert.Equal("Green Category", Header(printed, "Categories"))
            Assert.Equal("False", Header(printed, "UnRead"))
        Next
        Assert.Equal("", Header(lunch, "Categories"))
        Assert.Equal("True", Header(lunch, "UnRead"))
    End Sub

    <Fact>
    Public Sub PrintEverythingPrintsTheMailsTheFiltersWouldStop()
        Dim started As Date = Now
        ' The subject does not match "*report", so only print-everything can print this mail.
        Dim lunch As String = AddMail(FolderDir("Inbox", "Reports"), "c-lunch", "Lunch " & m_token, "2026-11-01 09:00", "lu_" & m_token & ".pdf", "notes.zip")
        SetPrintNowFolders("Reports")
        SetAttachmentPrinting()
        ' Under the filters these settings would stop the PDF: attachments not wanted, and only
        ' *.doc taken. Print-everything prints it anyway, while ExceptionsList still drops
        ' notes.zip.
        SetSetting(Section, "PrintAttachmentsWanted", "0")
        SetSetting(Section, "FilterAttachmentsText", "*.doc")
        ' PrintEmailWanted was set to 0 by SetAttachmentPrinting, yet the assert below expects the
        ' mail itself on the print-out too.
        SetSetting(Section, "PrintWithOutlook", "1")
        ' With MarkAsReadWanted off, the mail stays unread even though it gets the success
        ' category.
        SetSetting(Section, "MarkAsReadWanted", "0")
        SetFilters("*report")
        Assert.Equal("Done.", RunPrintNow(True)(1))
        Assert.Single(PrintOutLines(), Function(l) l.Contains("Lunch " & m_token))
        ' Every attachment but the one in the Exceptions list.
        Assert.Equal({"lu_"}, HandedToPrintHelper(started).Select(Function(f) f.Substring(9, 3)).ToArray)
        Assert.NotNull(WaitForPrintedPdf("lu_" & m_token))
        ' Left unread, its category saved all the same.
        Assert.Equal("Green Category", Header(lunch, "Categories"))
        Assert.Equal("True", Header(lunch, "UnRead"))
    End Sub

    <Fact>
    Public Sub AFailingItemGetsTheFailureCategoryAndIsMarkedUnread()
        Dim broken As String = AddMail(FolderDir("Inbox", "Reports"), "a-broken", "Broken report", "2026-12-01 09:00", "br_" & m_token & ".pdf")
        ' Overwriting the PDF with text makes printing it fail.
        File.WriteAllText(Path.Combine(broken, "br_" & m_token & ".pdf"), "this is not a PDF")
        ' Starts as read, so the test shows that a failure marks a mail unread again rather than
        ' just leaving it.
        File.WriteAllText(Path.Combine(broken, "mail.txt"), File.ReadAllText(Path.Combine(broken, "mail.txt")).Replace("UnRead: True", "UnRead: False"))
        Dim unread As String = AddMail(FolderDir("Inbox", "Reports"), "a-unread", "Unread report", "2026-12-01 10:00", "un_" & m_token & ".pdf")
        File.WriteAllText(Path.Combine(unread, "un_" & m_token & ".pdf"), "this is not a PDF")
        ' Received later than the two broken mails, so it is printed after both failures, which
        ' shows a failure does not stop the run.
        Dim good As String = AddMail(FolderDir("Inbox", "Reports"), "b-good", "Good report", "2026-12-02 09:00", "gd_" & m_token & ".pdf")
        SetPrintNowFolders("Reports")
        SetAttachmentPrinting()
        Assert.Equal("Done.", RunPrintNow(True)(1))
        For Each failed As String In {broken, unread}
            Assert.Equal("Red Category", Header(failed, "Categories"))
            Assert.Equal("True", Header(failed, "UnRead"))
        Next
        Assert.Contains("PrintHelperEx failed to print", LogText())
        ' The next item is printed all the same.
        Assert.NotNull(WaitForPrintedPdf("gd_" & m_token))
        Assert.Equal("Green Category", Header(good, "Categories"))
        Assert.Equal("False", Header(good, "UnRead"))
    End Sub

    <Fact>
    Public Sub CancelStopsBeforeTheNextItem()
        For i As Integer = 1 To 3
            ' Three mails on successive days; m1 is the oldest and so the first printed.
            AddMail(FolderDir("Inbox", "Reports"), "m" & i, "Cancel " & i & " " & m_token, "2026-12-0" & i & " 09:00")
        Next
        ' A fourth mail in the second folder shows that Cancel also stops the run before the next
        ' folder.
        AddMail(FolderDir("Inbox", "Invoices"), "m4", "Cancel 4 " & m_token, "2026-12-04 09:00")
        SetPrintNowFolders("Reports", "Invoices")
        SetSetting(Section, "PrintEmailWanted", "1")
        SetSetting(Section, "PrintWithOutlook", "1")
        SetSetting(Section, "PrintAttachmentsWanted", "0")
        Dim labels As String() = RunPrintNow(True, cancel:=True)
        ' Print-out lines are tab-separated, with the subject in the fourth field. Only the first
        ' mail was printed before the queued Cancel was seen.
        Assert.Equal({"Cancel 1 " & m_token}, PrintOutLines().Where(Function(l) l.Contains(m_token)).Select(Function(l) l.Split(ControlChars.Tab)(3)).ToArray)
        ' A cancelled run still ends with the label at "Done.".
        Assert.Equal("Done.", labels(1))
        ' No success category is set, so the printed mail gets none.
        Assert.Equal("", Header(Path.Combine(FolderDir("Inbox", "Reports"), "m1"), "Categories"))
        ' The second mail was never reached, so it stays unread.
        Assert.Equal("True", Header(Path.Combine(FolderDir("Inbox", "Reports"), "m2"), "UnRead"))
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Maps folder names to the directory on disk. For example, ("Inbox", "Reports") becomes
    ''' m_store\Personal Folders\Inbox\Reports.
    ''' </summary>
    Private Function FolderDir(ByVal ParamArray parts() As String) As String
        Return Path.Combine({m_store, Store}.Concat(parts).ToArray)
    End Function

    ''' <summary>
    ''' Walks down from the namespace's top folders by exact name. First throws when a name is
    ''' missing. A new Application on each call reads the store as it is now; with no parts it
    ''' returns the store root.
    ''' </summary>
    Private Shared Function FolderByPath(ByVal ParamArray parts() As String) As Outlook.MAPIFolder
        Dim folders As IEnumerable = New Outlook.Application().GetNamespace("MAPI").Folders
        Dim folder As Outlook.MAPIFolder = Nothing
        For Each part As String In {Store}.Concat(parts)
            folder = folders.Cast(Of Outlook.MAPIFolder).First(Function(f) f.Name = part)
            folders = folder.Folders
        Next
        Return folder
    End Function

    ''' <summary>A mail made by hand in the store: its folder, mail.txt and the attachments (a real PDF or PNG by extension).</summary>
    Private Function AddMail(ByVal folderDir As String, ByVal dirName As String, ByVal subject As String, ByVal received As String, ByVal ParamArray attachments() As String) As String
        Dim mailDir As String = Path.Combine(folderDir, dirName)
        Directory.CreateDirectory(mailDir)
        File.WriteAllText(Path.Combine(mailDir, "mail.txt"),
            "Subject: " & subject & vbLf & "From: Alice Smith" & vbLf & "SenderEmailAddress: alice@example.com" & vbLf &
            "To: bob@example.com" & vbLf & "ReceivedTime: " & received & vbLf & "Categories: " & vbLf & "UnRead: True" & vbLf &
            vbLf & "Body of " & subject & vbLf)
        For Each attachment As String In attachments
            Dim attachmentPath As String = Path.Combine(mailDir, attachment)
            Select Case Path.GetExtension(attachment).ToLowerInvariant
                Case ".pdf"
                    MakePdf(attachmentPath, New Size(612, 792))
                Case ".png"
                    ' A small white picture with a black block, enough to make a real PNG file for
                    ' the printer.
                    Using picture As New Bitmap(300, 200)
                        Using g As Graphics = Graphics.FromImage(picture)
                            g.Clear(Color.White)
                            g.FillRectangle(Brushes.Black, 20, 20, 120, 60)
                        End Using
                        picture.Save(attachmentPath, Imaging.ImageFormat.Png)
                    End Using
                Case Else
                    ' Any other extension gets plain text rather than a real file of its kind;
                    ' these attachments are expected never to be printed.
                    File.WriteAllText(attachmentPath, "not to be printed")
            End Select
        Next
        Return mailDir
    End Function

    ''' <summary>A header line of the mail's mail.txt as it is on disk now.</summary>
    Private Shared Function Header(ByVal mailDir As String, ByVal key As String) As String
        For Each line As String In File.ReadAllLines(Path.Combine(mailDir, "mail.txt"))
            If line.Trim = "" Then Exit For
            If line.StartsWith(key & ":") Then Return line.Substring(key.Length + 1).Trim
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns "" for a key that was never saved, so a missing folder count fails the compare
    ''' instead of throwing.
    ''' </summary>
    Private Shared Function Saved(ByVal key As String) As String
        Return GetSetting(Profile, Section, key, "")
    End Function

    ''' <summary>
    ''' The print-out file lives in the shared temp folder and holds lines from other runs too,
    ''' which is why callers match on m_token. A missing file reads as no lines.
    ''' </summary>
    Private Shared Function PrintOutLines() As String()
        Dim standIn As String = Path.Combine(Path.GetTempPath(), "OutlookStandIn.txt")
        Return If(File.Exists(standIn), File.ReadAllLines(standIn), {})
    End Function

    ''' <summary>The files CAutoPrint handed to PrintHelperEx since then, in their order.</summary>
    Private Shared Function HandedToPrintHelper(ByVal since As Date) As List(Of String)
        Dim handed As New List(Of String)
        For Each line As String In LogText().Split(ControlChars.Lf)
            Dim fields As String() = line.Split(ControlChars.Tab)
            If fields.Length >= 5 AndAlso fields(1) = "AutoPrint.CAutoPrint" AndAlso fields(2) = "HandToPrintHelper" AndAlso
                    Date.Parse(fields(0)) >= since.AddSeconds(-1) Then
                Dim m = System.Text.RegularExpressions.Regex.Match(fields(4), "^Printing (.*) through ")
                If m.Success Then handed.Add(Path.GetFileName(m.Groups(1).Value))
            End If
        Next
        Return handed
    End Function

    ''' <summary>The printer's PDFs written since then (an image job has no title of its own).</summary>
    Private Shared Function PrintedSince(ByVal since As Date) As List(Of String)
        Dim printed As New List(Of String)
        If Directory.Exists(PrintedDir) Then
            printed.AddRange(Directory.GetFiles(PrintedDir, "*.pdf").Where(Function(f) File.GetLastWriteTime(f) >= since.AddSeconds(-1)))
        End If
        Return printed
    End Function

    ''' <summary>
    ''' Writes the Print Now list straight into the settings, without the page, as count, name,
    ''' EntryID and StoreID per index. Every name is looked up under Inbox.
    ''' </summary>
    Private Sub SetPrintNowFolders(ByVal ParamArray names() As String)
        SetSetting(Section, "PrintNowFolderCount", CStr(names.Length))
        For i As Integer = 0 To names.Length - 1
            Dim folder As Outlook.MAPIFolder = FolderByPath("Inbox", names(i))
            SetSetting(Section, "PrintNowFolderName" & i, folder.Name)
            SetSetting(Section, "PrintNowFolderEntryId" & i, folder.EntryID)
            SetSetting(Section, "PrintNowFolderStoreId" & i, folder.StoreID)
        Next
    End Sub

    ''' <summary>
    ''' Attachments only: PDFs and PNGs, ZIPs excepted, a green category on success and a red one on
    ''' failure, and read once printed.
    ''' </summary>
    Private Shared Sub SetAttachmentPrinting()
        SetSetting(Section, "PrintEmailWanted", "0")
        SetSetting(Section, "PrintAttachmentsWanted", "1")
        SetSetting(Section, "FilterAttachmentsText", "*.pdf;*.png")
        SetSetting(Section, "ExceptionsList", "*.zip")
        SetSetting(Section, "PrintSuccessCategory", "Green Category")
        SetSetting(Section, "PrintFailureCategory", "Red Category")
        SetSetting(Section, "MarkAsReadWanted", "1")
    End Sub

    ''' <summary>"Only those which match", with the subject filter on.</summary>
    Private Shared Sub SetFilters(ByVal subjectPattern As String)
        SetSetting(Section, "PrintNowPrintEverything", "False")
        SetSetting(Section, "FilterEnabled", "True")
        SetSetting(Section, "FilterSubjectEnabled", "1")
        SetSetting(Section, "FilterSubjectText", subjectPattern)
    End Sub

    ''' <summary>Opens the page, clicks Print Now (and Cancel once the first item is done); returns the two progress labels.</summary>
    Private Function RunPrintNow(ByVal printEverything As Boolean, Optional ByVal cancel As Boolean = False) As String()
        ' CStr of a Boolean gives "True" or "False", the same form the other tests write for this
        ' key.
        SetSetting(Section, "PrintNowPrintEverything", CStr(printEverything))
        Dim labels As String() = Nothing
        OnUiThread(Sub()
                       Dim page As UC1 = OpenPage()
                       ' A click on Cancel waiting in the queue: it is seen once the first item is done.
                       If cancel Then page.BeginInvoke(New Action(Sub() ClickButton(page.cmdCancel)))
                       ClickButton(page.cmdPrintNow)
                       ' The labels are read after the click returns, since the whole Print Now
                       ' run happens inside that click, pumping messages as it goes, which is how
                       ' the queued Cancel gets through.
                       labels = {page.lblFolderProgress.Text, page.lblMailProgress.Text}
                       ' Print Now is enabled again once a run ends, cancelled or not.
                       Assert.True(page.cmdPrintNow.Enabled)
                       ClosePage(page)
                   End Sub)
        Return labels
    End Function

    ''' <summary>
    ''' The page is hosted in a form of its own size with a TestHost. Show and DoEvents let the work
    ''' queued on showing run, so the lists are filled before the test reads them.
    ''' </summary>
    Private Shared Function OpenPage() As UC1
        Dim page As New UC1
        page.SetHost(New TestHost)
        Dim window As New Form With {.ClientSize = page.Size, .Text = "PrintNowTests"}
        window.Controls.Add(page)
        window.Show()
        Application.DoEvents()
        Return page
    End Function

    Private Shared Sub ClosePage(ByVal page As UC1)
        ' FindForm returns the form OpenPage made; disposing it also disposes the page inside it.
        Dim window As Form = page.FindForm
        window.Close()
        window.Dispose()
    End Sub

    ''' <summary>Raises the button's Click as a click of the mouse does.</summary>
    Private Shared Sub ClickButton(ByVal button As Control)
        ' Reflection is needed because OnClick is protected. Unlike Button.PerformClick, it does
        ' not check that the control can be selected. The virtual call still reaches a button's
        ' own override.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    Private Shared Function ListOf(ByVal list As ListBox) As String()
        ' Items are turned into strings with CStr, so the arrays compare with Assert.Equal.
        Return list.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray
    End Function

    ''' <summary>
    ''' Answers the next folder picker as a person would: ticks (or selects) the folders at these
    ''' paths and clicks OK, or clicks Cancel.
    ''' </summary>
    Private Shared Function AnswerPicker(ByVal ok As Boolean, ByVal ParamArray paths() As String) As PickerSeen
        ' A WinForms timer ticks on the thread that runs its message loop, so this must be called
        ' on the UI thread before the click that opens the picker. It polls every 50 ms for a
        ' visible form named frmPickOutlookFolders.
        Dim seen As New PickerSeen
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim picker As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmPickOutlookFolders" AndAlso f.Visible)
                If picker Is Nothing Then Exit Sub
                ' Stopped and disposed at the first sight of the picker, so each call answers
                ' exactly one picker.
                timer.Stop()
                timer.Dispose()
                seen.Shown = True
                Dim tree As TreeView = CType(picker.Controls.Find("tvwFolders", True)(0), TreeView)
                seen.HelpText = picker.Controls.Find("lblHelp", True)(0).Text
                seen.CheckBoxes = tree.CheckBoxes
                For Each node As TreeNode In AllNodes(tree.Nodes)
                    ' What the page marked is recorded before anything is changed.
                    If node.Checked OrElse (Not tree.CheckBoxes AndAlso node Is tree.SelectedNode) Then seen.Marked.Add(node.Name)
                    ' Every tick is cleared so that only the given paths end up chosen.
                    node.Checked = False
                Next
                For Each folderPath As String In paths
                    ' Find matches node names, which are folder paths, and searches the whole
                    ' tree. Without check boxes, each path is selected in turn, so the last one
                    ' wins.
                    Dim node As TreeNode = tree.Nodes.Find(folderPath, True)(0)
                    If tree.CheckBoxes Then node.Checked = True Else tree.SelectedNode = node
                Next
                CType(picker.Controls.Find(If(ok, "cmdOK", "cmdCancel"), True)(0), Button).PerformClick()
            End Sub
        timer.Start()
        Return seen
    End Function

    ''' <summary>
    ''' Depth-first, each parent before its children, so every node in the tree is visited.
    ''' </summary>
    Private Shared Function AllNodes(ByVal nodes As TreeNodeCollection) As List(Of TreeNode)
        Dim all As New List(Of TreeNode)
        For Each node As TreeNode In nodes
            all.Add(node)
            all.AddRange(AllNodes(node.Nodes))
        Next
        Return all
    End Function

    ''' <summary>Runs the WinForms part on a thread of its own, as a host's window thread.</summary>
    Private Shared Sub OnUiThread(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     body()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

#End Region

End Class
