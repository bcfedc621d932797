' Lets the user edit two saved sets of print settings, a general set in PageSettings.xml and an
' email set in EmailPageSettings.xml, each stored as an XML-serialized PageSettings object in the
' app data folder. Every setup handler follows the same path. It loads the file with
' ReadMyPageSettings. If that returns Nothing, it rewrites the file through StripUnicodeCharacters
' and reads it again, and if the read still fails it falls back to the default printer's page
' settings. It then shows a page-setup or print dialog and, on OK, serializes the whole object
' back over the same file. Because each save writes both page and printer parts, the page-setup
' and printer-setup buttons for one file share and overwrite each other's state.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports ElnetoShared.CYSUtil
Imports ElnetoShared.CLog
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.IO
Public Class frmPrinterPageSetups
    ''' <summary>
    ''' Registry section passed to GetSetting when rebuilding missing printer settings from the
    ''' stored Collate and NumberOfCopies values.
    ''' </summary>
    Private Const m_section As String = "AutoPrint"
    Private Const m_friendlyName As String = "Auto Print"

#Region "Page and Printer Setup"

    ''' <summary>
    ''' Loads the general settings file, or half-inch defaults when it is absent or unreadable. It
    ''' then lets the user edit paper, margins, orientation and printer, and saves only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub cmdPageSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPageSetup.Click
        On Error GoTo ErrorHandler
        ' lineNumber is a stage marker, not a source line: 2 loading, 4 printer settings and
        ' logging, 6 dialog, 8 saving. ErrorHandler reports the last stage reached.
        Dim lineNumber As Integer = 2

        Dim oPageSettings As System.Drawing.Printing.PageSettings = Nothing
        Dim oWriter As System.IO.StreamWriter
        Dim pageSettingsFile As String = YSUtil_GetAppDataFolder(False) & "PageSettings.xml"

        ' A missing file is not created here; the defaults are only written if the user later
        ' clicks OK.
        If My.Computer.FileSystem.FileExists(pageSettingsFile) = False Then
            'Page settings file does not exist
            'Create page settings file with some default settings
            oPageSettings = New System.Drawing.Printing.PageSettings
            ' Each read of the printer's DefaultPageSettings gives a new copy, so the margins are
            ' set on the copy kept. Margins are in hundredths of an inch, so 50 is half an inch on
            ' each side.
            oPageSettings = oPageSettings.PrinterSettings.DefaultPageSettings
            oPageSettings.Margins.Top = 50
            oPageSettings.Margins.Left = 50
            oPageSettings.Margins.Right = 50
            oPageSettings.Margins.Bottom = 50
        Else
            ' ReadMyPageSettings shows its own error box and returns Nothing on failure, so a
            ' damaged file can show up to two messages before the defaults are used.
            oPageSettings = ReadMyPageSettings(pageSettingsFile)
            If oPageSettings Is Nothing Then
                StripUnicodeCharacters(pageSettingsFile)
                oPageSettings = ReadMyPageSettings(pageSettingsFile)
                If oPageSettings Is Nothing Then
                    oPageSettings = New System.Drawing.Printing.PageSettings
                    oPageSettings = oPageSettings.PrinterSettings.DefaultPageSettings
                    oPageSettings.Margins.Top = 50
                    oPageSettings.Margins.Left = 50
                    oPageSettings.Margins.Right = 50
                    oPageSettings.Margins.Bottom = 50
                End If
            End If
        End If

        lineNumber = 4
        ' A deserialized object may come back without PrinterSettings. One is then built from the
        ' stored Collate (default False) and NumberOfCopies (default 1) and attached, so the
        ' dialog and the serializer work on the same object.
        Dim oPrinterSettings As System.Drawing.Printing.PrinterSettings = oPageSettings.PrinterSettings
        If oPrinterSettings Is Nothing Then
            oPrinterSettings = New System.Drawing.Printing.PrinterSettings
            oPrinterSettings.Collate = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "Collate", False))
            oPrinterSettings.Copies = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "NumberOfCopies", 1))
            oPageSettings.PrinterSettings = oPrinterSettings
        End If

        ' Logging the margins before and after the dialog lets a log reader compare what the user
        ' changed, in hundredths of an inch.
        WriteToLog("cmdPageSetup", "Page margins (before): " & oPageSettings.Margins.ToString())

        lineNumber = 6
        Dim oPageSetupDialog As New PageSetupDialog

        ' The dialog edits these objects directly, so after OK the same oPageSettings holds the
        ' user's choices and is serialized as is.
        oPageSetupDialog.PageSettings = oPageSettings
        ' The same PrinterSettings instance is attached to oPageSettings, so a printer chosen in
        ' the dialog is saved with the page settings.
        oPageSetupDialog.PrinterSettings = oPrinterSettings
        oPageSetupDialog.EnableMetric = True
        oPageSetupDialog.AllowMargins = True
        oPageSetupDialog.AllowOrientation = True
        oPageSetupDialog.AllowPaper = True
        oPageSetupDialog.AllowPrinter = True
        oPageSetupDialog.ShowNetwork = True

        ' On Cancel nothing is written, although StripUnicodeCharacters may already have rewritten
        ' the file during loading.
        Dim oDialogResult As DialogResult = oPageSetupDialog.ShowDialog()

        lineNumber = 8
        'If user clicks OK then save settings
        If oDialogResult = DialogResult.OK Then
            ' Every save in this form stores the same fixed print file name.
            oPrinterSettings.PrintFileName = "abc.txt"

            ' StreamWriter with only a path overwrites the existing file and writes UTF-8.
            oWriter = New System.IO.StreamWriter(pageSettingsFile)
            'Serialize and save page settings
            Dim mySerializer As XmlSerializer
            mySerializer = New XmlSerializer(oPageSettings.GetType)
            ' Mono reads Duplex 0 (no Duplex member) for a CUPS queue, which XmlSerializer refuses.
            If oPageSettings.PrinterSettings.Duplex = 0 Then oPageSettings.PrinterSettings.Duplex = Duplex.Default
            mySerializer.Serialize(oWriter, oPageSettings)
            oWriter.Close()

            WriteToLog("cmdPageSetup", "Page margins (after): " & oPageSettings.Margins.ToString())
        End If

        Exit Sub
' Errors are shown, not rethrown, so a failed click leaves the form open and the file as far as it
' got.
ErrorHandler:
        YSUtil_MsgBox("Error occurred at line " & lineNumber & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.cmdPageSetup")
    End Sub

    ''' <summary>
    ''' Loads the general settings file and shows the print dialog for printer, copies, collation,
    ''' page range and print-to-file. On OK it saves the whole PageSettings object, including
    ''' margins from page setup, back to the file.
    ''' </summary>
    Private Sub cmdPrinterSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrinterSetup.Click
        On Error GoTo ErrorHandler

        Dim oPageSettings As System.Drawing.Printing.PageSettings = Nothing

        Dim pageSettingsFile As String = YSUtil_GetAppDataFolder(False) & "PageSettings.xml"
        If My.Computer.FileSystem.FileExists(pageSettingsFile) = True Then
            oPageSettings = ReadMyPageSettings(pageSettingsFile)
            If oPageSettings Is Nothing Then
                StripUnicodeCharacters(pageSettingsFile)
                oPageSettings = ReadMyPageSettings(pageSettingsFile)
                If oPageSettings Is Nothing Then
                    oPageSettings = New System.Drawing.Printing.PageSettings
                    ' Unlike the page-setup handlers, this fallback keeps the driver's default
                    ' margins instead of forcing 50 on each side.
                    oPageSettings = oPageSettings.PrinterSettings.DefaultPageSettings
                End If
            End If
        Else
            oPageSettings = New System.Drawing.Printing.PageSettings
            oPageSettings = oPageSettings.PrinterSettings.DefaultPageSettings
        End If

        Dim oPrinterSettings As System.Drawing.Printing.PrinterSettings
        oPrinterSettings = oPageSettings.PrinterSettings
        If oPrinterSettings Is Nothing Then
            oPrinterSettings = New System.Drawing.Printing.PrinterSettings
            oPrinterSettings.Collate = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "Collate", False))
            oPrinterSettings.Copies = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "NumberOfCopies", 1))
            oPrinterSettings.PrintFileName = "abc.txt"
            oPageSettings.PrinterSettings = oPrinterSettings
        End If

        Dim oPrintDialog As New PrintDialog
        ' Only the printer part is given to the dialog; margins and paper in oPageSettings come
        ' back unchanged and are saved as loaded.
        oPrintDialog.PrinterSettings = oPrinterSettings
        oPrintDialog.AllowCurrentPage = False
        oPrintDialog.AllowPrintToFile = True
        oPrintDialog.AllowSelection = False
        oPrintDialog.AllowSomePages = True
        oPrintDialog.ShowNetwork = True

        Dim oDialogResult As DialogResult = oPrintDialog.ShowDialog()

        If oDialogResult = DialogResult.OK Then
            ' Nothing for an Integer is 0, so a range left at page 1 with no end page is saved as
            ' 1 to 1. For example FromPage 1 and ToPage 0 become 1 to 1, while FromPage 2 and
            ' ToPage 0 are saved as is.
            If oPageSettings.PrinterSettings.FromPage = 1 And oPageSettings.PrinterSettings.ToPage = Nothing Then
                oPageSettings.PrinterSettings.ToPage = 1
            End If

            Dim oWriter As New System.IO.StreamWriter(pageSettingsFile)
            'Serialize and save page settings
            Dim oSerializer As XmlSerializer
            oPrinterSettings.PrintFileName = "abc.txt"
            oSerializer = New XmlSerializer(oPageSettings.GetType)
            ' Same Duplex correction as in cmdPageSetup_Click, needed before every Serialize call.
            If oPageSettings.PrinterSettings.Duplex = 0 Then oPageSettings.PrinterSettings.Duplex = Duplex.Default
            oSerializer.Serialize(oWriter, oPageSettings)
            oWriter.Close()
        End If

        Exit Sub
ErrorHandler:
        Dim errMsg As String = Err.Description
        YSUtil_MsgBox("Error occurred.  Reason: " & errMsg, MsgBoxStyle.OkOnly, "AutoPrint.cmdPrinterSetup")
        ' When the message has XmlSerializer's malformed-document wording, a second box names the
        ' settings file, since deleting it makes the next load use defaults.
        If errMsg.StartsWith("There is an error in XML document") Then
            YSUtil_MsgBox("Try deleting the file at " & YSUtil_GetAppDataFolder(False) & "\PageSettings.xml", MsgBoxStyle.OkOnly, "")
        End If
    End Sub
#End Region

#Region "Email Page and Printer Setup"

    ''' <summary>
    ''' Same flow as cmdPageSetup_Click but on EmailPageSettings.xml with its own log name. The
    ''' email and general files never share values, apart from both falling back to the same
    ''' registry copies and collate settings.
    ''' </summary>
    Private Sub cmdEmailPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmailPageSetup.Click
        On Error GoTo ErrorHandler
        Dim lineNumber As Integer = 2

        Dim oPageSettings As System.Drawing.Printing.PageSettings = Nothing
        Dim oWriter As System.IO.StreamWriter
        ' A separate file from PageSettings.xml, so email printing can keep its own margins and
        ' printer.
        Dim pageSettingsFile As String = YSUtil_GetAppDataFolder(False) & "EmailPageSettings.xml"

        If My.Computer.FileSystem.FileExists(pageSettingsFile) = False Then
            'Page settings file does not exist
            'Create page settings file with some default settings
            oPageSettings = New System.Drawing.Printing.PageSettings
            oPageSettings = oPageSettings.PrinterSettings.DefaultPageSettings
            oPageSettings.Margins.Top = 50
            oPageSettings.Margins.Left = 50
            oPageSettings.Margins.Right = 50
            oPageSettings.Margins.Bottom = 50
        Else
            oPageSettings = ReadMyPageSettings(pageSettingsFile)

            If oPageSettings Is Nothing Then
                StripUnicodeCharacters(pageSettingsFile)
                oPageSettings = ReadMyPageSettings(pageSettingsFile)
                If oPageSettings Is Nothing Then
                    oPageSettings = New System.Drawing.Printing.PageSettings
                    oPageSettings = oPageSettings.PrinterSettings.DefaultPageSettings
                    oPageSettings.Margins.Top = 50
                    oPageSettings.Margins.Left = 50
                    oPageSettings.Margins.Right = 50
                    oPageSettings.Margins.Bottom = 50
                End If
            End If
        End If

        lineNumber = 4
        Dim oPrinterSettings As System.Drawing.Printing.PrinterSettings = oPageSettings.PrinterSettings
        If oPrinterSettings Is Nothing Then
            oPrinterSettings = New System.Drawing.Printing.PrinterSettings
            oPrinterSettings.Collate = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "Collate", False))
            oPrinterSettings.Copies = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "NumberOfCopies", 1))
            ' Attaching the new object matters because the dialog below edits oPrinterSettings
            ' while oPageSettings is what gets serialized.
            oPageSettings.PrinterSettings = oPrinterSettings
        End If

        WriteToLog("cmdEmailPageSetup", "Page margins (before): " & oPageSettings.Margins.ToString())
        lineNumber = 6
        Dim oPageSetupDialog As New PageSetupDialog
        oPageSetupDialog.PageSettings = oPageSettings
        oPageSetupDialog.PrinterSettings = oPrinterSettings
        oPageSetupDialog.EnableMetric = True
        oPageSetupDialog.AllowMargins = True
        oPageSetupDialog.AllowOrientation = True
        oPageSetupDialog.AllowPaper = True
        oPageSetupDialog.AllowPrinter = True
        oPageSetupDialog.ShowNetwork = True

        Dim oDialogResult As DialogResult = oPageSetupDialog.ShowDialog
        lineNumber = 8
        'If user clicks OK then save settings
        If oDialogResult = DialogResult.OK Then
            oPrinterSettings.PrintFileName = "abc.txt"

            oWriter = New System.IO.StreamWriter(pageSettingsFile)
            'Serialize and save page settings
            Dim mySerializer As XmlSerializer
            mySerializer = New XmlSerializer(oPageSettings.GetType)
            ' The zero-Duplex correction must come before Serialize, or the write fails and the
            ' file is left truncated by the StreamWriter just opened.
            If oPageSettings.PrinterSettings.Duplex = 0 Then oPageSettings.PrinterSettings.Duplex = Duplex.Default
            mySerializer.Serialize(oWriter, oPageSettings)
            oWriter.Close()

            WriteToLog("cmdEmailPageSetup", "Page margins (after): " & oPageSettings.Margins.ToString())
        End If

        Exit Sub
ErrorHandler:
        YSUtil_MsgBox("Error occurred at line " & lineNumber & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.cmdEmailPageSetup")
    End Sub

    ''' <summary>
    ''' Email counterpart of cmdPrinterSetup_Click. Unlike that handler, its fallback also sets
    ''' half-inch margins. Its stage markers are 2 loading, 6 printer settings, 8 dialog and 10
    ''' saving.
    ''' </summary>
    Private Sub cmdEmailPrinterSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmailPrinterSetup.Click
        On Error GoTo ErrorHandler
        Dim lineNumber As Integer = 2

        Dim oEncoding As System.Text.Encoding = Nothing
        Dim oSettings As System.Drawing.Printing.PageSettings = Nothing

        Dim pageSettingsFile As String = YSUtil_GetAppDataFolder(False) & "EmailPageSettings.xml"
        If My.Computer.FileSystem.FileExists(pageSettingsFile) = True Then
            oSettings = ReadMyPageSettings(pageSettingsFile)
            If oSettings Is Nothing Then
                StripUnicodeCharacters(pageSettingsFile)
                oSettings = ReadMyPageSettings(pageSettingsFile)
                If oSettings Is Nothing Then
                    oSettings = New System.Drawing.Printing.PageSettings
                    oSettings = oSettings.PrinterSettings.DefaultPageSettings
                    oSettings.Margins.Top = 50
                    oSettings.Margins.Left = 50
                    oSettings.Margins.Right = 50
                    oSettings.Margins.Bottom = 50
                End If
            End If
        Else
            oSettings = New System.Drawing.Printing.PageSettings
            oSettings = oSettings.PrinterSettings.DefaultPageSettings
            oSettings.Margins.Top = 50
            oSettings.Margins.Left = 50
            oSettings.Margins.Right = 50
            oSettings.Margins.Bottom = 50
        End If

        lineNumber = 6
        Dim oPrinterSettings As System.Drawing.Printing.PrinterSettings = oSettings.PrinterSettings
        If oPrinterSettings Is Nothing Then
            oPrinterSettings = New System.Drawing.Printing.PrinterSettings
            oPrinterSettings.Collate = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "Collate", False))
            oPrinterSettings.Copies = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "NumberOfCopies", 1))
            oPrinterSettings.PrintFileName = "abc.txt"
            oSettings.PrinterSettings = oPrinterSettings
        End If

        lineNumber = 8
        Dim oPrintDialog As New PrintDialog
        oPrintDialog.PrinterSettings = oPrinterSettings
        oPrintDialog.AllowCurrentPage = False
        oPrintDialog.AllowPrintToFile = True
        oPrintDialog.AllowSelection = False
        oPrintDialog.AllowSomePages = True
        oPrintDialog.ShowNetwork = True

        Dim oDialogResult As DialogResult = oPrintDialog.ShowDialog
        lineNumber = 10
        If oDialogResult = DialogResult.OK Then
            ' Same single-page range rule as in cmdPrinterSetup_Click: from 1 with end 0 is saved
            ' as 1 to 1.
            If oSettings.PrinterSettings.FromPage = 1 And oSettings.PrinterSettings.ToPage = Nothing Then
                oSettings.PrinterSettings.ToPage = 1
            End If

            ' False overwrites the file; appending would leave two XML documents in one file, and
            ' the next read would fail.
            Dim myAppend As Boolean = False

            Dim oSW As System.IO.StreamWriter
            ' oEncoding is never set above, so the second branch runs and the file is written in
            ' StreamWriter's default UTF-8.
            If oEncoding IsNot Nothing Then
                oSW = New System.IO.StreamWriter(pageSettingsFile, myAppend, oEncoding)
            Else
                oSW = New System.IO.StreamWriter(pageSettingsFile, myAppend)
            End If

            'Serialize and save page settings
            Dim oSerializer As XmlSerializer
            oPrinterSettings.PrintFileName = "abc.txt"
            oSerializer = New XmlSerializer(oSettings.GetType)
            If oSettings.PrinterSettings.Duplex = 0 Then oSettings.PrinterSettings.Duplex = Duplex.Default
            oSerializer.Serialize(oSW, oSettings)

            oSW.Flush()
            oSW.Close()

            oSW.Dispose()
            oSW = Nothing
        End If

        Exit Sub
ErrorHandler:
        Dim myErrMsg As String = Err.Description
        YSUtil_MsgBox("Error occurred at line " & lineNumber & ".  Reason: " & myErrMsg, MsgBoxStyle.OkOnly, "AutoPrint.cmdEmailPrinterSetup")
        ' Clearing Err after the message leaves no pending error state when the handler returns.
        Err.Clear()

    End Sub
#End Region

#Region "Other Page and Printer Setup Functions"

    ''' <summary>
    ''' Deserializes a PageSettings from the given file using the encoding YSUtil_GetFileEncoding
    ''' detects. Any failure shows a message and falls out of the function with its default result
    ''' Nothing, which callers take as the signal to strip characters and retry.
    ''' </summary>
    Private Function ReadMyPageSettings(ByVal myPageSettingsFile As String) As System.Drawing.Printing.PageSettings
        On Error GoTo ErrorHandler

        ' This instance only supplies the type for the serializer; it is replaced by the
        ' deserialized object.
        Dim oSettings As New System.Drawing.Printing.PageSettings

        Dim oSerializer As XmlSerializer
        oSerializer = New XmlSerializer(oSettings.GetType)

        Dim oSR As StreamReader = Nothing

        ' Reading with the detected encoding matches StripUnicodeCharacters, which writes back in
        ' that same encoding, while the button handlers save in UTF-8.
        Dim oEncoding As System.Text.Encoding = YSUtil_GetFileEncoding(myPageSettingsFile)
        oSR = New StreamReader(myPageSettingsFile, oEncoding)

        oSettings = TryCast(oSerializer.Deserialize(oSR), System.Drawing.Printing.PageSettings)
        oSR.Close()

        Return oSettings

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.ReadMyPageSettings")
        Err.Clear()

        ' Closing the reader on failure releases the file, so StripUnicodeCharacters can reopen
        ' and overwrite it straight after.
        If oSR IsNot Nothing Then
            oSR.Close()
            oSR.Dispose()
        End If
        oSR = Nothing
    End Function

    ''' <summary>
    ''' Reads the whole settings file in its detected encoding, replaces characters through
    ''' RemoveUnicode, and overwrites the file in the same encoding. It returns True on success.
    ''' After an error it falls out with the Boolean default False, but callers ignore the result
    ''' and simply retry the read.
    ''' </summary>
    Private Function StripUnicodeCharacters(ByVal myPageSettingsFile As String) As Boolean
        On Error GoTo ErrorHandler

        ' Stage markers for the error message: 4 reading, 6 replacing, 8 writing.
        Dim lineNumber As Integer = 4

        Dim myEncoding As System.Text.Encoding = YSUtil_GetFileEncoding(myPageSettingsFile)
        Dim mySR As New System.IO.StreamReader(myPageSettingsFile, myEncoding)
        Dim myContent As String = mySR.ReadToEnd
        mySR.Close()
        mySR.Dispose()
        mySR = Nothing

        lineNumber = 6
        myContent = RemoveUnicode(myContent)

        lineNumber = 8
        Dim myAppend As Boolean = False
        Dim mySW As New System.IO.StreamWriter(myPageSettingsFile, myAppend, myEncoding)
        mySW.Write(myContent)
        mySW.Flush()
        mySW.Close()
        mySW.Dispose()
        mySW = Nothing

        Return True

ErrorHandler:
        YSUtil_MsgBox("Error occurred at line " & lineNumber & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.StripUnicodeCharacters")
    End Function

    ''' <summary>
    ''' Replaces every character outside tab (0x09) through tilde (0x7E) with "x", then every
    ''' "&amp;" with "x". The range includes line feed and carriage return, so line breaks survive,
    ''' while other control characters, DEL and all non-ASCII characters go. For example "Café &amp;
    ''' Co" becomes "Cafx x Co". Because "&amp;" is replaced too, entity references such as
    ''' &amp;amp; become plain text like xamp;, and the XML parser no longer reads them as entities.
    ''' </summary>
    Private Function RemoveUnicode(ByVal myInputString As String) As String
        On Error GoTo ErrorHandler

        Dim r As Regex = New Regex("[^\x09-\x7E]")
        Dim s As String = r.Replace(myInputString, "x")

        Return s.Replace("&", "x")
ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "AutoPrint.RemoveUnicode")
    End Function

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each call makes a new CLog and saves the message under the source name
    ''' "AutoPrint.CPrintItem", with the handler name passed in as the function name.
    ''' </summary>
    Private Overloads Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        Dim oLog As New ElnetoShared.CLog
        oLog.SaveMessage("AutoPrint.CPrintItem", functionName, msg, False)
        oLog = Nothing
    End Sub

    ''' <summary>
    ''' Applies the shared theme when the form loads, before the user can press any button.
    ''' </summary>
    Private Sub frmPrinterPageSetups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        YSUtil_SetTheme(Me)
    End Sub
#End Region

End Class
