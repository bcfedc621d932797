' Prints an HTML file from a form kept hidden, either by opening it in Word or by loading it into
' a WebBrowser control. PrintIt picks the route from m_printStyle. The Word route applies margins,
' orientation and printer options read from PageSettings.xml, prints, then closes Word. The
' browser route navigates, then waits in a DoEvents loop until the DocumentCompleted handler
' prints and clears the shared m_keepGoing flag, or until five seconds pass. Failures are reported
' through WriteToLog or YSUtil_MsgBox, and each route returns a Boolean result.
Imports Word = Microsoft.Office.Interop.Word

Friend Class frmPrintHTML
	
	' *************************************************************************************************************************
	' Routine to display a form an invisible form.
	' *************************************************************************************************************************
	Private Declare Function GetTickCount Lib "kernel32" () As Integer
	
	''' <summary>
	''' GetTickCount and Sleep serve only Pause, which polls the tick count between quarter-second
	''' sleeps.
	''' </summary>
	Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
	
	''' <summary>
	''' Created on the first browser print and reused afterwards; WithEvents lets
	''' m_ie_DocumentCompleted handle the end of each page load.
	''' </summary>
	Private WithEvents m_ie As System.Windows.Forms.WebBrowser
	''' <summary>
	''' Shared by PrintHTMLWithIE, the DocumentCompleted handler and the wait loop: set True before
	''' navigating, and cleared when the page prints or the wait times out.
	''' </summary>
	Private m_keepGoing As Boolean
	
	''' <summary>
	''' The form is hidden again on load, activation and first show, so its window never appears or
	''' shows in the taskbar while printing.
	''' </summary>
	Private Sub frmPrintHTML_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Me.ShowInTaskbar = False
		Me.Visible = False
	End Sub
	
	Private Sub frmPrintHTML_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
		Me.Visible = False
		
	End Sub
	
	Private Sub frmPrintHTML_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.ShowInTaskbar = False
		Me.Visible = False
	End Sub
	
	''' <summary>
	''' Any value of m_printStyle other than "Word" selects the browser route; m_fileName is the
	''' path handed to either route.
	''' </summary>
	Function PrintIt() As Boolean
		If m_printStyle = "Word" Then
			PrintIt = PrintHTMLWithWord(m_fileName)
		Else
			PrintIt = PrintHTMLWithIE(m_fileName)
		End If
	End Function
	
	Private Function PrintHTMLWithWord(ByVal strPath As String) As Boolean
		On Error GoTo ErrorHandler
		' The last step reached, which the error handler reports as the "line".
		Dim lineNumber As Integer = 2
		
        Dim msg As String
        Dim osettings As System.Drawing.Printing.PageSettings
        Dim wsettings As Microsoft.Office.Interop.Word.PageSetup
        Dim psettings As System.Drawing.Printing.PrinterSettings
		Dim objWD As Word.Application
		Dim oDoc As Word.Document
		Dim bSuccessful As Boolean = False
		Dim bCollate As Boolean
		Dim nCopies As Short
		Dim duplex As System.Drawing.Printing.Duplex
		Dim nPageFrom As Integer
		Dim lPageTo As Integer
		Dim PrintRange As Word.WdPrintOutRange
		Dim strPageRange As String
		WriteToLog("PrintHTMLW", "Preparing to print " & strPath)
		
		
		lineNumber = 4
		' Page and printer settings both come from the same file, so margins, orientation, printer
		' name, copies and range reflect one saved selection.
		osettings = FetchPageSettings("PageSettings.xml")
		psettings = FetchPrinterSettings("PageSettings.xml")
		
		lineNumber = 6
		objWD = New Word.ApplicationClass
		If Not objWD Is Nothing Then
			lineNumber = 8
			objWD.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone
			objWD.ActivePrinter = psettings.PrinterName
			lineNumber = 10
			' Opened with ConfirmConversions False, ReadOnly True, AddToRecentFiles False and
			' Visible True, so no conversion prompt appears and the file is not added to recent
			' files.
			oDoc = objWD.Documents.Open(strPath, (False), (True), (False), , , , , , , , (True))
			If Not oDoc Is Nothing Then
				lineNumber = 12
				' Inserts a break at the start of the story; the change lives only in memory,
				' since the document is read-only and is closed without saving.
				oDoc.ActiveWindow.Selection.HomeKey(Word.WdStoryType.wdTextFrameStory, Word.WdMovementType.wdMove)
                oDoc.ActiveWindow.Selection.InsertBreak()
				wsettings = oDoc.PageSetup
				
				wsettings.BottomMargin = osettings.Margins.Bottom
				wsettings.TopMargin = osettings.Margins.Top
				wsettings.LeftMargin = osettings.Margins.Left
				wsettings.RightMargin = osettings.Margins.Right
				If osettings.Landscape Then
					wsettings.Orientation = Microsoft.Office.Interop.Word.WdOrientation.wdOrientLandscape
				Else
					wsettings.Orientation = Microsoft.Office.Interop.Word.WdOrientation.wdOrientPortrait
				End If
				
				lineNumber = 14
				bCollate = psettings.Collate
				nCopies = psettings.Copies
				nPageFrom = psettings.FromPage
				lPageTo = psettings.ToPage
				' Built on every path, e.g. FromPage 2 and ToPage 5 give "2-5", but Word uses it
				' only when PrintRange is wdPrintRangeOfPages.
				strPageRange = CStr(nPageFrom) & "-" & CStr(lPageTo)
				
				duplex = psettings.Duplex
				
				' Maps each .NET PrintRange value to Word's equivalent; any other value leaves
				' PrintRange at its default.
				If psettings.PrintRange = Drawing.Printing.PrintRange.SomePages Then
					PrintRange = Word.WdPrintOutRange.wdPrintRangeOfPages
				ElseIf psettings.PrintRange = Drawing.Printing.PrintRange.AllPages Then 
					PrintRange = Word.WdPrintOutRange.wdPrintAllDocument
				ElseIf psettings.PrintRange = Drawing.Printing.PrintRange.CurrentPage Then 
					PrintRange = Word.WdPrintOutRange.wdPrintCurrentPage
				ElseIf psettings.PrintRange = Drawing.Printing.PrintRange.Selection Then 
					PrintRange = Word.WdPrintOutRange.wdPrintSelection
				End If
				
				' From here ErrorHandler is off, so a failure in PrintOut is checked
				' through Err.Number. Errors in Close or Quit pass silently, and the function
				' still returns True.
				On Error Resume Next
				Err.Clear()
				
				lineNumber = 20
				' Positional arguments are Background True, Range, Copies, Pages and Collate.
				oDoc.PrintOut(True, , PrintRange, , , , , nCopies, strPageRange, , , bCollate)
				
				lineNumber = 22
				If Err.Number Then
					WriteToLog("PrintHTMLW", "Warning: Failed to print.  Reason: " & Err.Description)
					msg = "Range: " & PrintRange.ToString & vbNewLine & "Copies: " & nCopies.ToString & vbNewLine & "Pages: " & strPageRange.ToString & vbNewLine & "Collate: " & bCollate.ToString & vbNewLine
					WriteToLog("PrintHTMLW", "Print parameters => " & vbNewLine & msg)
					WriteToLog("PrintHTMLW", "Defaulting to standard print...")
					Err.Clear()
					' The fallback prints with Word's defaults. It drops the saved range, copies
					' and collation; if it fails too, nothing counts as printed.
					oDoc.PrintOut((True))
				End If
				
				lineNumber = 22
				' Success reflects only the last PrintOut attempt, because Err was cleared before
				' the fallback.
				bSuccessful = (Err.Number = 0)
				If bSuccessful Then WriteToLog("PrintHTMLW", "Successfully printed " & strPath)
                oDoc.Close((False))
			End If
			
			' Word quits and its COM object is released only when no documents remain open in it;
			' otherwise the instance is left running.
			If objWD.Documents.Count = 0 Then
				objWD.Quit((False))
				System.Runtime.InteropServices.Marshal.ReleaseComObject(objWD)
			End If
		End If
		oDoc = Nothing
		objWD = Nothing
		PrintHTMLWithWord = bSuccessful
		Exit Function
ErrorHandler: 
		' Reports the step marker reached before the failure, e.g. 10 if opening the document
		' failed; the message box result is not used.
		msg = "Error occurred at line & " & CStr(lineNumber) & ".  Reason: " & Err.Description
		Call YSUtil_MsgBox(msg, MsgBoxStyle.OkCancel, m_section & ".PrintHTMLW")
		PrintHTMLWithWord = bSuccessful
		
	End Function
	
	Private Function PrintHTMLWithIE(ByVal strPath As String) As Boolean
		' **********************************************************************************
		'    Not working properly.  Argh!
		' **********************************************************************************
		On Error GoTo ErrorHandler
		Dim lineNumber As Integer
		Dim bSuccessful As Boolean = False
		
		
		' Cleared only by the DocumentCompleted handler or by the wait loop's timeout.
		m_keepGoing = True
		lineNumber = 2
        
		If m_ie Is Nothing Then
			m_ie = New System.Windows.Forms.WebBrowser
		End If
		
		lineNumber = 4
		' Navigation is asynchronous; printing happens in m_ie_DocumentCompleted, which is raised
		' while the wait loop pumps messages.
		m_ie.Navigate(New System.Uri(strPath))
		
		lineNumber = 6
		Call WaitForHTMLReadyStateComplete()
		
		
		' Returns True once the wait ends, whether the handler printed or the five seconds ran
		' out.
		PrintHTMLWithIE = True
		Exit Function
ErrorHandler: 
		Dim msg As String
		msg = "Error occurred at line & " & CStr(lineNumber) & ".  Reason: " & Err.Description
		Call YSUtil_MsgBox(msg, MsgBoxStyle.OkCancel, m_section & ".PrintHTMLN")
		PrintHTMLWithIE = bSuccessful
	End Function
	
	Private Sub m_ie_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles m_ie.DocumentCompleted
		On Error GoTo ErrorHandler
        WriteToLog("DocumentComplete", "URL: " & e.Url.ToString)
		' Print is called only after the document has finished loading; the flag is then cleared
		' to end the wait loop.
		m_ie.Print()
		WriteToLog("DocumentComplete", "Successfully printed HTML attachment")
		m_keepGoing = False
		
		Exit Sub
ErrorHandler: 
		Dim msg As String = "Error occurred at line " & CStr(Erl()) & ".  Reason: " & Err.Description
		Call YSUtil_MsgBox(msg, MsgBoxStyle.OkOnly, m_section & ".DocumentComplete")
	End Sub
	
	''' <summary>
	''' Called here with no document, so the loop ends only when m_keepGoing is cleared by the
	''' handler or by the timeout.
	''' </summary>
	Private Sub WaitForHTMLReadyStateComplete(Optional ByRef ieDocument As Object = Nothing)
		On Error Resume Next
		Dim lClosingHTMLSeconds As Integer
        Dim dtTime As Date = Now()
        While m_keepGoing
            If Not ieDocument Is Nothing Then
                If ieDocument.ReadyState = "complete" Then
                    m_keepGoing = False
                End If
            End If
            
            If m_keepGoing Then
                lClosingHTMLSeconds = DateDiff(DateInterval.Second, dtTime, Now())
                ' The timeout fires once DateDiff reports 6 or more seconds since the loop began.
                If lClosingHTMLSeconds > 5 Then
                    m_keepGoing = False
                End If
            End If
            ' DoEvents lets the WebBrowser raise DocumentCompleted on this thread while the loop
            ' runs.
            System.Windows.Forms.Application.DoEvents()
        End While
	End Sub
	
	Private Sub Pause()
		' Reads the PauseForSeconds setting with a default of 0; values under 3 are raised to 3,
		' so 0 gives a 3000 ms wait.
		Dim lPauseSeconds As Integer = GetSetting(m_appTitle, m_section, "PauseForSeconds", CStr(0))
		Dim msSecondsToWait As Integer
		Dim msSecondsStarted As Integer
		Dim msSecondsNow As Integer
		Dim tElapsed As Integer
		If lPauseSeconds < 3 Then
			lPauseSeconds = 3
		End If
		msSecondsStarted = GetTickCount()
		msSecondsToWait = lPauseSeconds * 1000
		
		Do While tElapsed < msSecondsToWait
			msSecondsNow = GetTickCount()
			' Math.Abs keeps the elapsed count non-negative; each pass sleeps 250 ms and pumps
			' messages, so the form keeps processing events.
			tElapsed = Math.Abs(msSecondsNow - msSecondsStarted)
			Sleep(250)
			System.Windows.Forms.Application.DoEvents()
		Loop 
	End Sub
End Class
