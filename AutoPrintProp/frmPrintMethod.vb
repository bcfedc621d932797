' Dialog for choosing AutoPrint settings: print style, how pages are resized and the PDF
' resolution, kept with Visual Basic's GetSetting and SaveSetting. On load, saved values are read
' and the matching option buttons are checked. OK writes the checked options back, and Cancel
' closes without saving. LangStrings should be assigned before the form is shown, because Load
' uses it for captions.
Imports ElnetoShared
Friend Class frmPrintMethod
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Load and OK both use this section name, so keys written on OK are the ones read back on the
    ''' next load.
    ''' </summary>
    Const m_section As String = "AutoPrint"
    Public Property LangStrings() As Dictionary(Of String, String)
        Get
            Return m_langStrings
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            m_langStrings = Value
        End Set
    End Property
    Dim m_langStrings As Dictionary(Of String, String)
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
	
	''' <summary>
	''' The radio checks map to stored text, "BuiltIn" or "Basic", and to ReduceToFit codes 0, 1 or
	''' 2. If no resize or DPI button is checked, that key is left as it was.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim printStyle As String

        If optBuiltIn.Checked = True Then
            printStyle = "BuiltIn"
        ElseIf optAdobe.Checked = True Then
            printStyle = "Basic"
        Else
            printStyle = "BuiltIn"
        End If
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintStyle", printStyle)

        If optResizeNone.Checked = True Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ReduceToFit", CStr(0))
        ElseIf optResizeReduce.Checked = True Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ReduceToFit", CStr(1))
        ElseIf optResizeScale.Checked = True Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ReduceToFit", CStr(2))
        End If

        If opt200DPI.Checked = True Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PDF_DPI", "200")
        ElseIf opt300DPI.Checked = True Then
            SaveSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PDF_DPI", "300")
        End If

        Me.Close()
    End Sub
	
	Private Sub frmPrintMethod_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim printStyle As String
        Dim reduceToFit As Integer
        Dim dpi As String

        CYSUtil.YSUtil_SetTheme(Me)

        ' The numbers are keys passed with the language dictionary to look up localized captions.
        FramePrintMethods.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(193))
        lblInstructions.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(194))
        optBuiltIn.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(196))
        optResizeNone.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(197))
        optResizeReduce.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(198))
        optResizeScale.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, CStr(199))

        ' The stored text "BuiltIn" selects optBuiltIn, and any other stored value selects
        ' optAdobe.
        printStyle = GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PrintStyle", "BuiltIn")
        If printStyle = "Basic" Then
            optAdobe.Checked = True
        ElseIf printStyle = "BuiltIn" Then
            optBuiltIn.Checked = True
        Else
            optAdobe.Checked = True
        End If

        ' Stored values outside 0 to 2 leave the resize buttons as designed.
        reduceToFit = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "ReduceToFit", CStr(1)))
        If reduceToFit = 0 Then
            optResizeNone.Checked = True
        ElseIf reduceToFit = 1 Then
            optResizeReduce.Checked = True
        ElseIf reduceToFit = 2 Then
            optResizeScale.Checked = True
        End If

        ' Converting through CInt normalises the stored text, so " 300" becomes "300". Any result
        ' other than "200", such as "250", checks opt300DPI.
        dpi = CStr(CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle(), m_section, "PDF_DPI", "200")))

        If dpi = "200" Then opt200DPI.Checked = True Else opt300DPI.Checked = True

    End Sub
End Class
