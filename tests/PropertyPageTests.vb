Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports AutoPrintProp
Imports ElnetoInterfaceEngine
Imports ElnetoShared

''' <summary>
''' The property page UC1 and its dialogs, opened as the add-in's host opens them (JOBS A1-A4,
''' A8-A11). A modal window (a prompt, a dialog) is answered by a WinForms timer. The tests share the
''' settings files with the PrintHelperEx tests, so they run in their collection.
''' </summary>
<Collection("PrintHelperEx")>
Public Class PropertyPageTests
    Implements IDisposable

    ''' <summary>The host object the page calls back.</summary>
    Public Class Host
        ''' <summary>
        ''' The interop Application object is created with the host; the opening test asks it for a
        ''' folder by entry ID.
        ''' </summary>
        Public ReadOnly Property OutlookApplication As New Microsoft.Office.Interop.Outlook.Application
        ''' <summary>
        ''' Every help text the page sends is appended here, duplicates included, so tests can count
        ''' the calls.
        ''' </summary>
        Public ReadOnly HotHelp As New List(Of String)

        ''' <summary>
        ''' Only the help text is recorded; the error state is ignored.
        ''' </summary>
        Public Sub SetHotHelp(ByRef theHelpText As String, ByRef theErrorState As String)
            HotHelp.Add(theHelpText)
        End Sub
    End Class

    Private ReadOnly m_host As New Host
    Private ReadOnly m_window As New Form
    ''' <summary>
    ''' Assigned in the constructor from CreateObject, then placed in m_window so that showing the
    ''' window shows the page.
    ''' </summary>
    Private ReadOnly m_page As UC1

    ''' <summary>Creates the page by its ProgId; Show hands it the host and shows it.</summary>
    Public Sub New()
        ' Automatic printing is turned off before the page is created. A test's own Given calls
        ' still reach the controls, because the tests call them before Show.
        UseProfile()
        Given("AutomaticallyPrintIncomingEmailWanted", "False")
        ' Late-bound creation by ProgId; the Object result is converted to UC1 on assignment.
        m_page = CreateObject("UC1_NET.UC1")
        m_window.Controls.Add(m_page)
    End Sub

    ''' <summary>
    ''' An interface view of the same control; SetHost, Apply, SendPropMessage and Enabled are
    ''' called through IModulePropAPI.
    ''' </summary>
    Private ReadOnly Property Page As IModulePropAPI
        Get
            Return m_page
        End Get
    End Property

    Private Sub Show()
        Dim theHost As Object = m_host
        Page.SetHost(theHost)
        m_window.Show()
        ' DoEvents runs the messages queued by showing the window before a test inspects or drives
        ' the controls.
        Application.DoEvents()
    End Sub

    ''' <summary>Brings up the button's tab and clicks the button.</summary>
    Private Sub ClickOnPage(ByVal button As Button)
        ' PerformClick does nothing for a button that cannot be selected, and a button on a tab
        ' that is not shown is not visible, so its tab is selected first. Contains searches
        ' descendants, and First fails the test if no tab holds the button.
        m_page.vsIndexTab1.SelectedTab = m_page.vsIndexTab1.TabPages.Cast(Of TabPage).First(Function(t) t.Contains(button))
        button.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the form also disposes the page it contains.
        m_window.Dispose()
    End Sub

    ''' <summary>Saves AutoPrint settings, given as key, value, key, value, ...</summary>
    Private Shared Sub Given(ByVal ParamArray keysAndValues() As String)
        ' Steps through the arguments in pairs, writing each to the AutoPrint section:
        ' ("PauseForSeconds", "7") sets one key.
        For i As Integer = 0 To keysAndValues.Length - 1 Step 2
            SetSetting("AutoPrint", keysAndValues(i), keysAndValues(i + 1))
        Next
    End Sub

    Private Shared Function Setting(ByVal key As String) As String
        ' "(missing)" comes back for a key that was never saved, so an assertion shows an absent
        ' key plainly.
        Return GetSetting(Profile, "AutoPrint", key, "(missing)")
    End Function

    ''' <summary>
    ''' Runs the action; each time a new modal window is on top, answer gets it. Clicks must be
    ''' posted (Click), so that a dialog they open runs outside the timer.
    ''' </summary>
    Private Shared Sub WhileModal(ByVal answer As Action(Of Form), ByVal action As Action)
        Dim lastTop As Form = Nothing
        ' A WinForms timer ticks on the UI thread only while messages are pumped, which the modal
        ' loop does while action is blocked in it; windows are checked every 200 ms.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    ' The last visible modal form in OpenForms is taken as the one on top.
                    Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                    ' lastTop stops a window from being answered again on later ticks; clearing it
                    ' when no modal is open lets a window shown again later be answered again.
                    If top IsNot Nothing AndAlso top IsNot lastTop Then
                        lastTop = top
                        answer(top)
                    ElseIf top Is Nothing Then
                        lastTop = Nothing
                    End If
                End Sub
            timer.Start()
            ' action runs synchronously; when it returns, the Using block disposes the timer,
            ' which ends the ticks.
            action()
        End Using
    End Sub

    Private Shared Sub Click(ByVal button As Control)
        ' The cast to IButtonControl binds PerformClick, so only button-like controls are
        ' accepted; BeginInvoke queues the click and returns at once.
        button.BeginInvoke(New MethodInvoker(AddressOf CType(button, IButtonControl).PerformClick))
    End Sub

    Private Shared Function Find(ByVal parent As Control, ByVal name As String) As Control
        ' Searches all descendants by Name; First throws if none is found, so the test fails at
        ' the missing control.
        Return parent.Controls.Find(name, True).First
    End Function

    ''' <summary>Runs Apply, answering each prompt in turn; returns the prompts' texts.</summary>
    Private Function Prompts(ByVal ParamArray answers() As String) As List(Of String)
        Dim texts As New List(Of String)
        WhileModal(Sub(box)
                       ' The prompt's text is read by reflection from its non-public instance
                       ' field msgbox_text.
                       texts.Add(box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                       Dim buttons = box.Controls.OfType(Of Button)
                       ' The nth prompt gets answers(n - 1), since texts already holds it. Past
                       ' the last answer, or when no button has the wanted text, the last button
                       ' is clicked: Prompts("Yes", "OK") clicks Yes, then OK, then the last
                       ' button of any third prompt.
                       Click(If(buttons.FirstOrDefault(Function(b) texts.Count <= answers.Length AndAlso b.Text = answers(texts.Count - 1)), buttons.Last))
                   End Sub, AddressOf Page.Apply)
        Return texts
    End Function

    ''' <summary>A section of the page's strings file.</summary>
    Private Shared Function Strings(ByVal section As String) As Dictionary(Of String, String)
        Dim theStrings As Dictionary(Of String, String) = Nothing
        ' theStrings starts as Nothing and is returned as the section's table, so the loader sets
        ' it through its argument.
        CYSUtil.YSUtil_LoadLanguageStrings(theStrings, section)
        Return theStrings
    End Function

    Private Shared Function Text(ByVal key As Integer) As String
        ' Strings are keyed by number as text: Text(178) reads key "178" of the AutoPrint section,
        ' so prompt expectations follow the strings file.
        Return Strings("AutoPrint")(CStr(key))
    End Function

    <Fact>
    Public Sub OpeningThePageLabelsItAndLoadsTheSavedValues()
        ' The folder's entry and store IDs are saved as "stale" and only its full path is real;
        ' the test expects the page to find the folder by path and save its current entry ID.
        Given("FilterSenderText", "Bob*", "PauseForSeconds", "7", "PageNumberPosition", "Top",
              "PrintStatusSuccess", "Unsuccessfully", "PrintFailureCategory", "Green Category", "FolderCount", "1",
              "FolderName0", "Inbox", "FolderEntryId0", "stale", "FolderStoreId0", "stale",
              "FolderFullPath0", "\\Personal Folders\Inbox", "TempPath", "/tmp/saved/")
        Show()

        ' Captions are compared exactly, including the & mnemonic markers and the double space.
        Assert.Equal({"&AutoPrint  Email", "&Print Settings", "Print &Now", "&Exceptions"},
                     m_page.vsIndexTab1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        ' Collects labels, button-based controls (check boxes and option buttons included) and
        ' group boxes left without text; only their names are asserted, so a failure lists them.
        Dim unlabelled = AllControls(m_page).Where(Function(c) (TypeOf c Is Label OrElse TypeOf c Is ButtonBase OrElse TypeOf c Is GroupBox) AndAlso c.Text = "")
        Assert.Empty(unlabelled.Select(Function(c) c.Name))
        Assert.Equal("Bob*", m_page.txtSender.Text)
        Assert.Equal("7", m_page.txtPauseForSeconds.Text)
        Assert.Equal("/tmp/saved/", m_page.txtSaveFolder.Text)
        Assert.Equal("Top", m_page.cboPageNumberPosition.Text)
        Assert.Equal("Green Category", m_page.cboDefaultCategory.Text)
        Assert.Contains("(none)", m_page.cboDefaultCategory.Items.Cast(Of String))
        Assert.Contains("Purple Category", m_page.cboDefaultCategory.Items.Cast(Of String))
        Assert.Equal({"Inbox"}, m_page.lstFolderName.Items.Cast(Of String))
        Dim mapi = m_host.OutlookApplication.GetNamespace("MAPI")
        ' Resolving the saved entry ID back to the Inbox path shows that the stale ID was replaced
        ' on load.
        Assert.Equal("\\Personal Folders\Inbox", mapi.GetFolderFromID(Setting("FolderEntryId0")).FolderPath)
        ' Loading saved values must not count as a change.
        Assert.False(m_page.Dirty)
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth-first: each control followed by all of its descendants, so controls inside tab
        ' pages and group boxes are included.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    <Fact>
    Public Sub HotHelpReachesTheHostOncePerControlUntilReset()
        Show()
        ' A move at (5, 5) with no button pressed, as if the pointer were over the subject box.
        Dim onSubject As New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0)
        ' OnMouseMove is protected, so it is called by reflection; this raises MouseMove without
        ' moving the real pointer.
        Dim moveOver = Sub(c As Control) GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {onSubject})
        m_host.HotHelp.Clear()

        moveOver(m_page.txtSubject)
        moveOver(m_page.txtSubject)
        Page.SendPropMessage("ResetHelpText", "")
        ' Two moves before the reset send one help text and the move after it sends another, so
        ' exactly two identical entries are expected.
        moveOver(m_page.txtSubject)

        Dim help As String = Strings("AutoPrintHelp")("txtSubject")
        Assert.Equal({help, help}, m_host.HotHelp)
    End Sub

    <Fact>
    Public Sub TypingASubjectChecksItsFilterAndOnlyThenMakesThePageDirty()
        Given("FilterSubjectText", "", "FilterEnabled", "False")
        Show()
        Assert.False(m_page.Dirty)

        ' Setting Text raises the change handling that typing would.
        m_page.txtSubject.Text = "*invoice*"

        Assert.True(m_page.chkFilterSubject.Checked)
        Assert.True(m_page.optFilterOnlyThose.Checked)
        Assert.True(m_page.Dirty)
        ' Choosing all emails undoes the subject filter check.
        m_page.optFilterAllEmails.Checked = True
        Assert.False(m_page.chkFilterSubject.Checked)
    End Sub

    <Fact>
    Public Sub ApplySavesEverySettingUnderTheProfile()
        Dim saveFolder As String = NewWorkDir()
        Show()
        With m_page
            .txtSubject.Text = "*invoice*"
            .txtSender.Text = "Alice"
            .txtFilterSenderAddress.Text = ""
            .txtFilterTo.Text = ""
            .chkFilterSenderAddress.Checked = False
            .chkFilterTo.Checked = False
            .chkPrintEmailWanted.Checked = True
            .txtPrintAttachmentsFilter.Text = "*.pdf"
            .cboPrintEmailStatus.Text = "Successfully"
            .cboDefaultCategory.Text = "Red Category"
            .chkFitToResize.Checked = False
            .chkCenterPage.Checked = True
            .chkMarkAsReadWanted.Checked = False
            .chkRemoveEmailHeaderWanted.Checked = True
            .chkPageNumbersWanted.Checked = True
            .cboPageNumberPosition.Text = "Top"
            .cboPageNumbersAlignment.Text = "Left"
            .chkIncludeAccountNameWanted.Checked = True
            .txtPauseForSeconds.Text = "5"
            .txtSaveFolder.Text = saveFolder
            .optPrintNowObeySettings.Checked = True
            .txtExceptionsList.Text = "*.zip"
            .chkPrintWithOutlook.Checked = True
        End With

        ' With no answers given, the empty result shows that Apply raised no prompt for this
        ' complete set of values.
        Assert.Empty(Prompts())

        ' Flags are stored in two forms, 1/0 for some keys and True/False for others; TempPath
        ' gains a trailing backslash over the folder typed.
        Dim expected As New Dictionary(Of String, String) From {
            {"AutomaticallyPrintIncomingEmailWanted", "False"}, {"PrintEmailWanted", "1"}, {"PrintAttachmentsWanted", "1"},
            {"FilterEnabled", "True"}, {"FilterSubjectEnabled", "1"}, {"FilterSubjectText", "*invoice*"},
            {"FilterSenderEnabled", "1"}, {"FilterSenderText", "Alice"}, {"FilterSenderAddressEnabled", "0"},
            {"FilterSenderAddressText", ""}, {"FilterToEnabled", "0"}, {"FilterToText", ""},
            {"FilterAttachmentsText", "*.pdf"}, {"PrintStatusSuccess", "Successfully"}, {"FitToResize", "False"},
            {"CenterPage", "True"}, {"MarkAsReadWanted", "0"}, {"RemoveEmailHeaderWanted", "1"},
            {"PageNumbersWanted", "1"}, {"PageNumberPosition", "Top"}, {"PageNumberAlignment", "Left"},
            {"IncludeAccountNameWanted", "1"}, {"PauseForSeconds", "5"}, {"TempPath", saveFolder & "\"},
            {"PrintSuccessCategory", "Red Category"}, {"PrintNowPrintEverything", "False"},
            {"ExceptionsList", "*.zip"}, {"PrintWithOutlook", "1"}}
        ' Each expected key is read back from the profile, so a key Apply did not write shows up
        ' as (missing).
        Assert.Equal(expected, expected.ToDictionary(Function(p) p.Key, Function(p) Setting(p.Key)))
        Assert.False(m_page.Dirty)
    End Sub

    <Fact>
    Public Sub ApplyWithoutAFolderAsksAndYesStopsBeforeSaving()
        ' Automatic printing is on with no folder chosen, which brings the folder prompt first.
        Given("AutomaticallyPrintIncomingEmailWanted", "True", "FolderCount", "0", "PrintEmailWanted", "0")
        Show()
        m_page.chkPrintEmailWanted.Checked = True
        m_page.txtPauseForSeconds.Text = "9"

        ' Yes to prompt 178 stops Apply: after OK on 180 nothing is saved, PrintEmailWanted keeps
        ' 0 and the page stays dirty.
        Assert.Equal({Text(178), Text(180)}, Prompts("Yes", "OK"))
        Assert.Equal("0", Setting("PrintEmailWanted"))
        Assert.True(m_page.Dirty)
    End Sub

    <Fact>
    Public Sub ApplyWarnsOfNothingToPrintAndOfASubjectWithoutAWildcard()
        Given("AutomaticallyPrintIncomingEmailWanted", "True", "PrintEmailWanted", "0",
              "PrintAttachmentsWanted", "0", "FilterAttachmentsText", "", "PrintStatusSuccess", "Unsuccessfully")
        Show()
        m_page.txtSubject.Text = "Invoice"

        ' Warning 176, about nothing to print, is acknowledged, then Yes goes to 184 about the
        ' subject without a wildcard; the saved status stays and the page ends clean.
        Assert.Equal({Text(176), Text(184)}, Prompts("OK", "Yes"))
        Assert.Equal("Unsuccessfully", Setting("PrintStatusSuccess"))
        Assert.False(m_page.Dirty)
    End Sub

    <Fact>
    Public Sub ApplyWithoutAFolderGoesOnWhenToldNoAndStopsAtAQuotedPatternWithoutWildcard()
        Given("AutomaticallyPrintIncomingEmailWanted", "True", "FolderCount", "0", "FilterSubjectEnabled", "0",
              "FilterSubjectText", "", "PauseForSeconds", "3")
        Show()
        m_page.txtPrintAttachmentsFilter.Text = "'report.pdf'"
        m_page.txtPauseForSeconds.Text = "8"

        ' No to 178 lets Apply go on; the quoted pattern brings 182 and 186, and No to 186 stops
        ' it. Keys written before the stop keep their new values, with the quotes stripped from
        ' report.pdf, while PauseForSeconds keeps 3, not the 8 typed.
        Assert.Equal({Text(178), Text(182), Text(186)}, Prompts("No", "OK", "No"))
        Assert.Equal("1", Setting("PrintAttachmentsWanted"))
        Assert.Equal("report.pdf", Setting("FilterAttachmentsText"))
        Assert.Equal("3", Setting("PauseForSeconds"))
    End Sub

    <Fact>
    Public Sub PrintMethodDialogLoadsAndSavesItsChoices()
        Given("PrintStyle", "Basic", "ReduceToFit", "2", "PDF_DPI", "300")
        Show()
        Dim loaded As New List(Of Boolean)
        WhileModal(Sub(dialog)
                       ' Given Basic, 2 and 300, the test expects optAdobe, optResizeScale and
                       ' opt300DPI to be checked when the dialog opens.
                       Dim options = {"optAdobe", "optResizeScale", "opt300DPI"}.Select(Function(n) CType(Find(dialog, n), RadioButton))
                       loaded.AddRange(options.Select(Function(o) o.Checked))
                       CType(Find(dialog, "optBuiltIn"), RadioButton).Checked = True
                       CType(Find(dialog, "optResizeNone"), RadioButton).Checked = True
                       CType(Find(dialog, "opt200DPI"), RadioButton).Checked = True
                       Click(Find(dialog, "cmdOK"))
                   End Sub, Sub() ClickOnPage(m_page.cmdPrintMethod))

        Assert.Equal({True, True, True}, loaded)
        ' optBuiltIn, optResizeNone and opt200DPI are expected to be saved as BuiltIn, 0 and 200.
        Assert.Equal({"BuiltIn", "0", "200"}, {Setting("PrintStyle"), Setting("ReduceToFit"), Setting("PDF_DPI")})
    End Sub

    ''' <summary>Opens the printer and page setup dialog from the page and clicks one of its buttons.</summary>
    Private Sub PrinterPageSetup(ByVal buttonName As String, ByVal answer As Action(Of Form))
        ' Counts how often the setup form comes on top: the first time it clicks the chosen
        ' button; the second time, after the inner dialog closes and the form is on top again, it
        ' clicks cmdExit.
        Dim theStep As Integer = 0
        WhileModal(Sub(top)
                       If TypeOf top Is frmPrinterPageSetups Then
                           theStep += 1
                           Click(Find(top, If(theStep = 1, buttonName, "cmdExit")))
                       Else
                           answer(top)
                       End If
                   End Sub, Sub() ClickOnPage(m_page.cmdPrinterPageSetup))
    End Sub

    ''' <summary>A settings file of the dialog, in the application data folder (made if missing).</summary>
    Private Shared Function SettingsFile(ByVal fileName As String) As String
        ' The folder is created from the GetAppDataFolder(True) path, while the file path is
        ' GetAppDataFolder(False) with fileName appended directly; backslashes become slashes.
        Directory.CreateDirectory(CYSUtil.YSUtil_GetAppDataFolder(True).Replace("\", "/"))
        Return (CYSUtil.YSUtil_GetAppDataFolder(False) & fileName).Replace("\", "/")
    End Function

    Private Shared Function ReadSettings(ByVal fileName As String) As PageSettings
        Using reader As New StreamReader(SettingsFile(fileName))
            ' Deserialize returns Object, which is converted to PageSettings on return.
            Return New XmlSerializer(GetType(PageSettings)).Deserialize(reader)
        End Using
    End Function

    <Fact>
    Public Sub PageSetupSavesTheChoiceAndPrintHelperExPrintsWithIt()
        ' Deleting the file first ensures the file read below was written by this dialog.
        File.Delete(SettingsFile("PageSettings.xml"))
        Show()

        PrinterPageSetup("cmdPageSetup",
                         Sub(dialog)
                             CType(Find(dialog, "combobox_size"), ComboBox).SelectedItem =
                                 CType(Find(dialog, "combobox_size"), ComboBox).Items.Cast(Of Object).First(Function(p) p.ToString.StartsWith("A4"))
                             Find(dialog, "textbox_left").Text = "50"
                             Click(Find(dialog, "button_ok"))
                         End Sub)

        Dim saved As PageSettings = ReadSettings("PageSettings.xml")
        Assert.Equal("PDF", saved.PrinterSettings.PrinterName)
        Assert.StartsWith("A4", saved.PaperSize.PaperName)
        ' PageSettings margins are in hundredths of an inch: 50 typed becomes 196 or 197, since 50
        ' / 25.4 × 100 = 196.85 rounds either way.
        Assert.InRange(saved.Margins.Left, 196, 197)

        Dim folder As String = NewWorkDir()
        ' The file name includes the unique work folder's name, so the matching line below belongs
        ' to this run.
        Dim htm As String = Path.Combine(folder, "setup_" & Path.GetFileName(folder) & ".htm")
        File.WriteAllText(htm, "<html><body>Page setup</body></html>")
        RunPrintHelper(WriteRequest(folder, htm, "Word"))
        ' The last line that names this file is taken, in case the file holds more than one.
        Dim printed As String = File.ReadAllLines(Path.Combine(Path.GetTempPath(), "WordStandIn.txt")).Last(Function(l) l.Contains(htm))
        Assert.Contains("Printer=PDF;", printed)
        ' The margin used for the print must equal the saved one, which ties the dialog's file to
        ' the print.
        Assert.Contains("LeftMargin=" & saved.Margins.Left & ";", printed)
    End Sub

    <Fact>
    Public Sub ADamagedEmailSettingsFileIsCleanedReadAndSavedByPrinterSetup()
        Dim theFile As String = SettingsFile("EmailPageSettings.xml")
        Dim original As New PageSettings With {.Margins = New Margins(123, 50, 50, 50)}
        original.PrinterSettings.Duplex = Duplex.Default
        Using writer As New StreamWriter(theFile)
            Call New XmlSerializer(GetType(PageSettings)).Serialize(writer, original)
        End Using
        ' A bare & inserted after the Left element makes the file invalid XML; the dialog is
        ' expected to remove it and still read Left as 123.
        File.WriteAllText(theFile, File.ReadAllText(theFile).Replace("<Left>123</Left>", "<Left>123</Left> & "))
        Show()

        ' The printer dialog is closed with its OK button, after which the file is expected to
        ' hold the cleaned settings.
        PrinterPageSetup("cmdEmailPrinterSetup", Sub(dialog) Click(dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK")))

        Assert.DoesNotContain("&", File.ReadAllText(theFile))
        Dim saved As PageSettings = ReadSettings("EmailPageSettings.xml")
        Assert.Equal(123, saved.Margins.Left)
        Assert.Equal("PDF", saved.PrinterSettings.PrinterName)
    End Sub

    <Fact>
    Public Sub TheChosenSaveFolderEndsInAutoPrint()
        Show()
        ' OnClick is invoked by reflection, which raises Click without selecting the button's tab;
        ' the folder dialog that opens is accepted with OK.
        WhileModal(Sub(dialog) Click(dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK")),
                   Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m_page.cmdSaveFolder, {EventArgs.Empty}))

        ' The chosen folder ends in AutoPrint and a backslash, and choosing it marks the page
        ' dirty.
        Assert.EndsWith("AutoPrint\", m_page.txtSaveFolder.Text)
        Assert.True(m_page.Dirty)
    End Sub

    <Fact>
    Public Sub EnabledReachesEveryDirectChild()
        Show()
        ' Setting Enabled through the interface is expected to disable each direct child itself,
        ' not only the page.
        Page.Enabled = False
        Assert.All(m_page.Controls.Cast(Of Control), Sub(c) Assert.False(c.Enabled))
    End Sub
End Class
