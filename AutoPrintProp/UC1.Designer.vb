Partial Class UC1
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC1))
        Me.vsIndexTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkAutomaticallyPrintIncomingEmail = New System.Windows.Forms.CheckBox()
        Me.frmIncomingFilterRules = New System.Windows.Forms.GroupBox()
        Me.C1SuperLabel4 = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.frmIncomingWhatToPrint = New System.Windows.Forms.GroupBox()
        Me.Label2 = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.txtPrintAttachmentsFilter = New C1.Win.C1Input.C1TextBox()
        Me.chkPrintAttachmentsWanted = New System.Windows.Forms.CheckBox()
        Me.chkPrintEmailWanted = New System.Windows.Forms.CheckBox()
        Me.txtFilterTo = New C1.Win.C1Input.C1TextBox()
        Me.txtFilterSenderAddress = New C1.Win.C1Input.C1TextBox()
        Me.txtSender = New C1.Win.C1Input.C1TextBox()
        Me.txtSubject = New C1.Win.C1Input.C1TextBox()
        Me.chkFilterTo = New System.Windows.Forms.CheckBox()
        Me.chkFilterSenderAddress = New System.Windows.Forms.CheckBox()
        Me.chkFilterSender = New System.Windows.Forms.CheckBox()
        Me.chkFilterSubject = New System.Windows.Forms.CheckBox()
        Me.optFilterOnlyThose = New System.Windows.Forms.RadioButton()
        Me.optFilterAllEmails = New System.Windows.Forms.RadioButton()
        Me.frmIncomingFolder = New System.Windows.Forms.GroupBox()
        Me.lstFolderName = New C1.Win.C1List.C1List()
        Me.cmdChooseMultiFolder = New C1.Win.C1Input.C1Button()
        Me.cmdChooseSingleFolder = New C1.Win.C1Input.C1Button()
        Me.C1DockingTabPage3 = New C1.Win.C1Command.C1DockingTabPage()
        Me.frmPrinterAndPageSetup = New System.Windows.Forms.GroupBox()
        Me.cmdPrinterPageSetup = New C1.Win.C1Input.C1Button()
        Me.lblPrinterPageSetupInstructions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.frameMarkAsReadWanted = New System.Windows.Forms.GroupBox()
        Me.cboPageNumbersAlignment = New C1.Win.C1List.C1Combo()
        Me.lblComma = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.lblPageNumbersInstructions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.cboPageNumberPosition = New C1.Win.C1List.C1Combo()
        Me.chkRemoveEmailHeaderWanted = New System.Windows.Forms.CheckBox()
        Me.chkPageNumbersWanted = New System.Windows.Forms.CheckBox()
        Me.chkIncludeAccountNameWanted = New System.Windows.Forms.CheckBox()
        Me.grpPDFOptions = New System.Windows.Forms.GroupBox()
        Me.cmdPrintMethod = New C1.Win.C1Input.C1Button()
        Me.lbl2PauseforSeconds = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.txtPauseForSeconds = New C1.Win.C1Input.C1TextBox()
        Me.lbl1PauseForSeconds = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.chkMarkAsReadWanted = New System.Windows.Forms.CheckBox()
        Me.frmImageOptions = New System.Windows.Forms.GroupBox()
        Me.chkCenterPage = New System.Windows.Forms.CheckBox()
        Me.chkFitToResize = New System.Windows.Forms.CheckBox()
        Me.lblImageOptions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.frmCategorizeEmails = New System.Windows.Forms.GroupBox()
        Me.cboPrintEmailStatus = New C1.Win.C1List.C1Combo()
        Me.lblCategorizeEmailsPrinted = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.lblCategorizeEmailsInstructions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.lblCategorizeEmailsWhen = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.cboDefaultCategory = New C1.Win.C1List.C1Combo()
        Me.C1DockingTabPage4 = New C1.Win.C1Command.C1DockingTabPage()
        Me.framePrintNow = New System.Windows.Forms.GroupBox()
        Me.framePrintOptions = New System.Windows.Forms.GroupBox()
        Me.optPrintNowPrintEverything = New System.Windows.Forms.RadioButton()
        Me.optPrintNowObeySettings = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New C1.Win.C1Input.C1Button()
        Me.lblMailProgress = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.lblFolderProgress = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.cmdPrintNow = New C1.Win.C1Input.C1Button()
        Me.cmdPrintNowChooseMultiFolder = New C1.Win.C1Input.C1Button()
        Me.cmdPrintNowChooseSingleFolder = New C1.Win.C1Input.C1Button()
        Me.lstPrintNowFolderName = New C1.Win.C1List.C1List()
        Me.C1DockingTabPage5 = New C1.Win.C1Command.C1DockingTabPage()
        Me.frmTempFolder = New System.Windows.Forms.GroupBox()
        Me.cmdSaveFolder = New C1.Win.C1Input.C1Button()
        Me.txtSaveFolder = New C1.Win.C1Input.C1TextBox()
        Me.Label6 = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.grpPrintEmailOptions = New System.Windows.Forms.GroupBox()
        Me.lblPrintEmailOptions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.chkPrintWithOutlook = New System.Windows.Forms.CheckBox()
        Me.GroupExceptions = New System.Windows.Forms.GroupBox()
        Me.lblExceptionInstructions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.txtExceptionsList = New C1.Win.C1Input.C1TextBox()
        Me.lblExceptionsList = New C1.Win.C1SuperTooltip.C1SuperLabel()
        CType(Me.vsIndexTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.vsIndexTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.frmIncomingFilterRules.SuspendLayout()
        Me.frmIncomingWhatToPrint.SuspendLayout()
        CType(Me.txtPrintAttachmentsFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFilterTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFilterSenderAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSender, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSubject, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmIncomingFolder.SuspendLayout()
        CType(Me.lstFolderName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdChooseMultiFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdChooseSingleFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage3.SuspendLayout()
        Me.frmPrinterAndPageSetup.SuspendLayout()
        CType(Me.cmdPrinterPageSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameMarkAsReadWanted.SuspendLayout()
        CType(Me.cboPageNumbersAlignment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPageNumberPosition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPDFOptions.SuspendLayout()
        CType(Me.cmdPrintMethod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPauseForSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmImageOptions.SuspendLayout()
        Me.frmCategorizeEmails.SuspendLayout()
        CType(Me.cboPrintEmailStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboDefaultCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage4.SuspendLayout()
        Me.framePrintNow.SuspendLayout()
        Me.framePrintOptions.SuspendLayout()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPrintNow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPrintNowChooseMultiFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPrintNowChooseSingleFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstPrintNowFolderName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage5.SuspendLayout()
        Me.frmTempFolder.SuspendLayout()
        CType(Me.cmdSaveFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSaveFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPrintEmailOptions.SuspendLayout()
        Me.GroupExceptions.SuspendLayout()
        CType(Me.txtExceptionsList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'vsIndexTab1
        '
        Me.vsIndexTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.vsIndexTab1.Controls.Add(Me.C1DockingTabPage3)
        Me.vsIndexTab1.Controls.Add(Me.C1DockingTabPage4)
        Me.vsIndexTab1.Controls.Add(Me.C1DockingTabPage5)
        Me.vsIndexTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsIndexTab1.Location = New System.Drawing.Point(0, 0)
        Me.vsIndexTab1.Name = "vsIndexTab1"
        Me.vsIndexTab1.SelectedIndex = 2
        Me.vsIndexTab1.Size = New System.Drawing.Size(505, 404)
        Me.vsIndexTab1.TabIndex = 0
        Me.vsIndexTab1.TabsSpacing = 5
        Me.vsIndexTab1.TabStyle = CType(4, C1.Win.C1Command.TabStyleEnum)
        Me.vsIndexTab1.TabTextAlignment = System.Drawing.StringAlignment.[Near]
        Me.vsIndexTab1.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.vsIndexTab1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1DockingTabPage1.CaptionText = "&AutoPrint Email"
        Me.C1DockingTabPage1.Controls.Add(Me.chkAutomaticallyPrintIncomingEmail)
        Me.C1DockingTabPage1.Controls.Add(Me.frmIncomingFilterRules)
        Me.C1DockingTabPage1.Controls.Add(Me.frmIncomingFolder)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(503, 379)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "&AutoPrint  Email"
        '
        'chkAutomaticallyPrintIncomingEmail
        '
        Me.chkAutomaticallyPrintIncomingEmail.AutoSize = True
        Me.chkAutomaticallyPrintIncomingEmail.Location = New System.Drawing.Point(11, 4)
        Me.chkAutomaticallyPrintIncomingEmail.Name = "chkAutomaticallyPrintIncomingEmail"
        Me.chkAutomaticallyPrintIncomingEmail.Size = New System.Drawing.Size(138, 17)
        Me.chkAutomaticallyPrintIncomingEmail.TabIndex = 6
        Me.chkAutomaticallyPrintIncomingEmail.Text = "Automatically print email"
        Me.chkAutomaticallyPrintIncomingEmail.UseVisualStyleBackColor = True
        '
        'frmIncomingFilterRules
        '
        Me.frmIncomingFilterRules.AutoSize = True
        Me.frmIncomingFilterRules.Controls.Add(Me.C1SuperLabel4)
        Me.frmIncomingFilterRules.Controls.Add(Me.frmIncomingWhatToPrint)
        Me.frmIncomingFilterRules.Controls.Add(Me.txtFilterTo)
        Me.frmIncomingFilterRules.Controls.Add(Me.txtFilterSenderAddress)
        Me.frmIncomingFilterRules.Controls.Add(Me.txtSender)
        Me.frmIncomingFilterRules.Controls.Add(Me.txtSubject)
        Me.frmIncomingFilterRules.Controls.Add(Me.chkFilterTo)
        Me.frmIncomingFilterRules.Controls.Add(Me.chkFilterSenderAddress)
        Me.frmIncomingFilterRules.Controls.Add(Me.chkFilterSender)
        Me.frmIncomingFilterRules.Controls.Add(Me.chkFilterSubject)
        Me.frmIncomingFilterRules.Controls.Add(Me.optFilterOnlyThose)
        Me.frmIncomingFilterRules.Controls.Add(Me.optFilterAllEmails)
        Me.frmIncomingFilterRules.Location = New System.Drawing.Point(9, 110)
        Me.frmIncomingFilterRules.Name = "frmIncomingFilterRules"
        Me.frmIncomingFilterRules.Size = New System.Drawing.Size(458, 275)
        Me.frmIncomingFilterRules.TabIndex = 4
        Me.frmIncomingFilterRules.TabStop = False
        Me.frmIncomingFilterRules.Text = "Filter Rules"
        '
        'C1SuperLabel4
        '
        Me.C1SuperLabel4.Location = New System.Drawing.Point(14, 145)
        Me.C1SuperLabel4.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.C1SuperLabel4.Name = "C1SuperLabel4"
        Me.C1SuperLabel4.Size = New System.Drawing.Size(428, 18)
        Me.C1SuperLabel4.TabIndex = 38
        Me.C1SuperLabel4.TabStop = False
        Me.C1SuperLabel4.Text = "Note: Wildcard characters * and ? are accepted use quotes for exact match."
        Me.C1SuperLabel4.UseMnemonic = True
        '
        'frmIncomingWhatToPrint
        '
        Me.frmIncomingWhatToPrint.AutoSize = True
        Me.frmIncomingWhatToPrint.Controls.Add(Me.Label2)
        Me.frmIncomingWhatToPrint.Controls.Add(Me.txtPrintAttachmentsFilter)
        Me.frmIncomingWhatToPrint.Controls.Add(Me.chkPrintAttachmentsWanted)
        Me.frmIncomingWhatToPrint.Controls.Add(Me.chkPrintEmailWanted)
        Me.frmIncomingWhatToPrint.Location = New System.Drawing.Point(6, 185)
        Me.frmIncomingWhatToPrint.Name = "frmIncomingWhatToPrint"
        Me.frmIncomingWhatToPrint.Size = New System.Drawing.Size(446, 71)
        Me.frmIncomingWhatToPrint.TabIndex = 5
        Me.frmIncomingWhatToPrint.TabStop = False
        Me.frmIncomingWhatToPrint.Text = "What To Print"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(236, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 19)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Use a "";"" to separate your items"
        Me.Label2.UseMnemonic = True
        '
        'txtPrintAttachmentsFilter
        '
        Me.txtPrintAttachmentsFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPrintAttachmentsFilter.Location = New System.Drawing.Point(230, 34)
        Me.txtPrintAttachmentsFilter.Name = "txtPrintAttachmentsFilter"
        Me.txtPrintAttachmentsFilter.Size = New System.Drawing.Size(210, 18)
        Me.txtPrintAttachmentsFilter.TabIndex = 2
        Me.txtPrintAttachmentsFilter.Tag = Nothing
        Me.txtPrintAttachmentsFilter.TextDetached = True
        '
        'chkPrintAttachmentsWanted
        '
        Me.chkPrintAttachmentsWanted.AutoSize = True
        Me.chkPrintAttachmentsWanted.Location = New System.Drawing.Point(13, 35)
        Me.chkPrintAttachmentsWanted.Name = "chkPrintAttachmentsWanted"
        Me.chkPrintAttachmentsWanted.Size = New System.Drawing.Size(206, 17)
        Me.chkPrintAttachmentsWanted.TabIndex = 1
        Me.chkPrintAttachmentsWanted.Text = "Print Attachments With This File Type:"
        Me.chkPrintAttachmentsWanted.UseVisualStyleBackColor = True
        '
        'chkPrintEmailWanted
        '
        Me.chkPrintEmailWanted.AutoSize = True
        Me.chkPrintEmailWanted.Location = New System.Drawing.Point(13, 16)
        Me.chkPrintEmailWanted.Name = "chkPrintEmailWanted"
        Me.chkPrintEmailWanted.Size = New System.Drawing.Size(97, 17)
        Me.chkPrintEmailWanted.TabIndex = 0
        Me.chkPrintEmailWanted.Text = "Print The Email"
        Me.chkPrintEmailWanted.UseVisualStyleBackColor = True
        '
        'txtFilterTo
        '
        Me.txtFilterTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFilterTo.Location = New System.Drawing.Point(146, 121)
        Me.txtFilterTo.Name = "txtFilterTo"
        Me.txtFilterTo.Size = New System.Drawing.Size(292, 18)
        Me.txtFilterTo.TabIndex = 9
        Me.txtFilterTo.Tag = Nothing
        Me.txtFilterTo.TextDetached = True
        '
        'txtFilterSenderAddress
        '
        Me.txtFilterSenderAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFilterSenderAddress.Location = New System.Drawing.Point(146, 99)
        Me.txtFilterSenderAddress.Name = "txtFilterSenderAddress"
        Me.txtFilterSenderAddress.Size = New System.Drawing.Size(292, 18)
        Me.txtFilterSenderAddress.TabIndex = 8
        Me.txtFilterSenderAddress.Tag = Nothing
        Me.txtFilterSenderAddress.TextDetached = True
        '
        'txtSender
        '
        Me.txtSender.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSender.Location = New System.Drawing.Point(146, 77)
        Me.txtSender.Name = "txtSender"
        Me.txtSender.Size = New System.Drawing.Size(292, 18)
        Me.txtSender.TabIndex = 7
        Me.txtSender.Tag = Nothing
        Me.txtSender.TextDetached = True
        '
        'txtSubject
        '
        Me.txtSubject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSubject.Location = New System.Drawing.Point(146, 55)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(292, 18)
        Me.txtSubject.TabIndex = 6
        Me.txtSubject.Tag = Nothing
        Me.txtSubject.TextDetached = True
        '
        'chkFilterTo
        '
        Me.chkFilterTo.AutoSize = True
        Me.chkFilterTo.Location = New System.Drawing.Point(22, 120)
        Me.chkFilterTo.Name = "chkFilterTo"
        Me.chkFilterTo.Size = New System.Drawing.Size(83, 17)
        Me.chkFilterTo.TabIndex = 5
        Me.chkFilterTo.Text = "To: Address"
        Me.chkFilterTo.UseVisualStyleBackColor = True
        '
        'chkFilterSenderAddress
        '
        Me.chkFilterSenderAddress.AutoSize = True
        Me.chkFilterSenderAddress.Location = New System.Drawing.Point(22, 98)
        Me.chkFilterSenderAddress.Name = "chkFilterSenderAddress"
        Me.chkFilterSenderAddress.Size = New System.Drawing.Size(101, 17)
        Me.chkFilterSenderAddress.TabIndex = 4
        Me.chkFilterSenderAddress.Text = "Sender Address"
        Me.chkFilterSenderAddress.UseVisualStyleBackColor = True
        '
        'chkFilterSender
        '
        Me.chkFilterSender.AutoSize = True
        Me.chkFilterSender.Location = New System.Drawing.Point(22, 76)
        Me.chkFilterSender.Name = "chkFilterSender"
        Me.chkFilterSender.Size = New System.Drawing.Size(91, 17)
        Me.chkFilterSender.TabIndex = 3
        Me.chkFilterSender.Text = "Sender Name"
        Me.chkFilterSender.UseVisualStyleBackColor = True
        '
        'chkFilterSubject
        '
        Me.chkFilterSubject.AutoSize = True
        Me.chkFilterSubject.Location = New System.Drawing.Point(22, 54)
        Me.chkFilterSubject.Name = "chkFilterSubject"
        Me.chkFilterSubject.Size = New System.Drawing.Size(85, 17)
        Me.chkFilterSubject.TabIndex = 2
        Me.chkFilterSubject.Text = "Subject Line"
        Me.chkFilterSubject.UseVisualStyleBackColor = True
        '
        'optFilterOnlyThose
        '
        Me.optFilterOnlyThose.AutoSize = True
        Me.optFilterOnlyThose.Location = New System.Drawing.Point(16, 34)
        Me.optFilterOnlyThose.Name = "optFilterOnlyThose"
        Me.optFilterOnlyThose.Size = New System.Drawing.Size(141, 17)
        Me.optFilterOnlyThose.TabIndex = 1
        Me.optFilterOnlyThose.TabStop = True
        Me.optFilterOnlyThose.Text = "Only those which match:"
        Me.optFilterOnlyThose.UseVisualStyleBackColor = True
        '
        'optFilterAllEmails
        '
        Me.optFilterAllEmails.AutoSize = True
        Me.optFilterAllEmails.Location = New System.Drawing.Point(16, 16)
        Me.optFilterAllEmails.Name = "optFilterAllEmails"
        Me.optFilterAllEmails.Size = New System.Drawing.Size(115, 17)
        Me.optFilterAllEmails.TabIndex = 0
        Me.optFilterAllEmails.TabStop = True
        Me.optFilterAllEmails.Text = "All Incoming Emails"
        Me.optFilterAllEmails.UseVisualStyleBackColor = True
        '
        'frmIncomingFolder
        '
        Me.frmIncomingFolder.AutoSize = True
        Me.frmIncomingFolder.Controls.Add(Me.lstFolderName)
        Me.frmIncomingFolder.Controls.Add(Me.cmdChooseMultiFolder)
        Me.frmIncomingFolder.Controls.Add(Me.cmdChooseSingleFolder)
        Me.frmIncomingFolder.Location = New System.Drawing.Point(9, 22)
        Me.frmIncomingFolder.Name = "frmIncomingFolder"
        Me.frmIncomingFolder.Size = New System.Drawing.Size(446, 99)
        Me.frmIncomingFolder.TabIndex = 3
        Me.frmIncomingFolder.TabStop = False
        Me.frmIncomingFolder.Text = "Incoming Email Folders To Watch"
        '
        'lstFolderName
        '
        Me.lstFolderName.Caption = "Outlook Folders"
        Me.lstFolderName.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.lstFolderName.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        Me.lstFolderName.Images.Add(CType(resources.GetObject("lstFolderName.Images"), System.Drawing.Image))
        Me.lstFolderName.Location = New System.Drawing.Point(12, 16)
        Me.lstFolderName.MatchEntryTimeout = CType(2000, Long)
        Me.lstFolderName.Name = "lstFolderName"
        Me.lstFolderName.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstFolderName.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstFolderName.PreviewInfo.ZoomFactor = 75.0R
        Me.lstFolderName.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.lstFolderName.Size = New System.Drawing.Size(288, 64)
        Me.lstFolderName.TabIndex = 8
        Me.lstFolderName.Text = "C1List1"
        Me.lstFolderName.PropBag = resources.GetString("lstFolderName.PropBag")
        '
        'cmdChooseMultiFolder
        '
        Me.cmdChooseMultiFolder.Location = New System.Drawing.Point(310, 43)
        Me.cmdChooseMultiFolder.Name = "cmdChooseMultiFolder"
        Me.cmdChooseMultiFolder.Size = New System.Drawing.Size(129, 26)
        Me.cmdChooseMultiFolder.TabIndex = 7
        Me.cmdChooseMultiFolder.Text = "Choose Multi Folder..."
        Me.cmdChooseMultiFolder.UseVisualStyleBackColor = True
        Me.cmdChooseMultiFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'cmdChooseSingleFolder
        '
        Me.cmdChooseSingleFolder.Location = New System.Drawing.Point(310, 13)
        Me.cmdChooseSingleFolder.Name = "cmdChooseSingleFolder"
        Me.cmdChooseSingleFolder.Size = New System.Drawing.Size(129, 26)
        Me.cmdChooseSingleFolder.TabIndex = 6
        Me.cmdChooseSingleFolder.Text = "Choose Folder..."
        Me.cmdChooseSingleFolder.UseVisualStyleBackColor = True
        Me.cmdChooseSingleFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'C1DockingTabPage3
        '
        Me.C1DockingTabPage3.Controls.Add(Me.frmPrinterAndPageSetup)
        Me.C1DockingTabPage3.Controls.Add(Me.frameMarkAsReadWanted)
        Me.C1DockingTabPage3.Controls.Add(Me.frmImageOptions)
        Me.C1DockingTabPage3.Controls.Add(Me.frmCategorizeEmails)
        Me.C1DockingTabPage3.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage3.Name = "C1DockingTabPage3"
        Me.C1DockingTabPage3.Size = New System.Drawing.Size(503, 379)
        Me.C1DockingTabPage3.TabIndex = 2
        Me.C1DockingTabPage3.Text = "&Print Settings"
        '
        'frmPrinterAndPageSetup
        '
        Me.frmPrinterAndPageSetup.Controls.Add(Me.cmdPrinterPageSetup)
        Me.frmPrinterAndPageSetup.Controls.Add(Me.lblPrinterPageSetupInstructions)
        Me.frmPrinterAndPageSetup.Location = New System.Drawing.Point(8, 80)
        Me.frmPrinterAndPageSetup.Name = "frmPrinterAndPageSetup"
        Me.frmPrinterAndPageSetup.Size = New System.Drawing.Size(448, 47)
        Me.frmPrinterAndPageSetup.TabIndex = 7
        Me.frmPrinterAndPageSetup.TabStop = False
        Me.frmPrinterAndPageSetup.Text = "Printer and Page Setup"
        '
        'cmdPrinterPageSetup
        '
        Me.cmdPrinterPageSetup.Location = New System.Drawing.Point(254, 16)
        Me.cmdPrinterPageSetup.Name = "cmdPrinterPageSetup"
        Me.cmdPrinterPageSetup.Size = New System.Drawing.Size(186, 22)
        Me.cmdPrinterPageSetup.TabIndex = 11
        Me.cmdPrinterPageSetup.Text = "Printer and Page Setup..."
        Me.cmdPrinterPageSetup.UseVisualStyleBackColor = True
        Me.cmdPrinterPageSetup.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'lblPrinterPageSetupInstructions
        '
        Me.lblPrinterPageSetupInstructions.AutoSize = True
        Me.lblPrinterPageSetupInstructions.Location = New System.Drawing.Point(19, 17)
        Me.lblPrinterPageSetupInstructions.Name = "lblPrinterPageSetupInstructions"
        Me.lblPrinterPageSetupInstructions.Size = New System.Drawing.Size(225, 19)
        Me.lblPrinterPageSetupInstructions.TabIndex = 5
        Me.lblPrinterPageSetupInstructions.Text = "Change the printer, margins and other settings:"
        Me.lblPrinterPageSetupInstructions.UseMnemonic = True
        '
        'frameMarkAsReadWanted
        '
        Me.frameMarkAsReadWanted.Controls.Add(Me.cboPageNumbersAlignment)
        Me.frameMarkAsReadWanted.Controls.Add(Me.lblComma)
        Me.frameMarkAsReadWanted.Controls.Add(Me.lblPageNumbersInstructions)
        Me.frameMarkAsReadWanted.Controls.Add(Me.cboPageNumberPosition)
        Me.frameMarkAsReadWanted.Controls.Add(Me.chkRemoveEmailHeaderWanted)
        Me.frameMarkAsReadWanted.Controls.Add(Me.chkPageNumbersWanted)
        Me.frameMarkAsReadWanted.Controls.Add(Me.chkIncludeAccountNameWanted)
        Me.frameMarkAsReadWanted.Controls.Add(Me.grpPDFOptions)
        Me.frameMarkAsReadWanted.Controls.Add(Me.lbl2PauseforSeconds)
        Me.frameMarkAsReadWanted.Controls.Add(Me.txtPauseForSeconds)
        Me.frameMarkAsReadWanted.Controls.Add(Me.lbl1PauseForSeconds)
        Me.frameMarkAsReadWanted.Controls.Add(Me.chkMarkAsReadWanted)
        Me.frameMarkAsReadWanted.Location = New System.Drawing.Point(10, 167)
        Me.frameMarkAsReadWanted.Name = "frameMarkAsReadWanted"
        Me.frameMarkAsReadWanted.Size = New System.Drawing.Size(448, 165)
        Me.frameMarkAsReadWanted.TabIndex = 1
        Me.frameMarkAsReadWanted.TabStop = False
        Me.frameMarkAsReadWanted.Text = "Print Options"
        '
        'cboPageNumbersAlignment
        '
        Me.cboPageNumbersAlignment.AutoSelect = True
        Me.cboPageNumbersAlignment.Caption = ""
        Me.cboPageNumbersAlignment.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPageNumbersAlignment.ColumnHeaders = False
        Me.cboPageNumbersAlignment.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.cboPageNumbersAlignment.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cboPageNumbersAlignment.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cboPageNumbersAlignment.ExtendRightColumn = True
        Me.cboPageNumbersAlignment.Images.Add(CType(resources.GetObject("cboPageNumbersAlignment.Images"), System.Drawing.Image))
        Me.cboPageNumbersAlignment.LimitToList = True
        Me.cboPageNumbersAlignment.Location = New System.Drawing.Point(273, 73)
        Me.cboPageNumbersAlignment.MatchEntryTimeout = CType(2000, Long)
        Me.cboPageNumbersAlignment.MaxDropDownItems = CType(5, Short)
        Me.cboPageNumbersAlignment.MaxLength = 32767
        Me.cboPageNumbersAlignment.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cboPageNumbersAlignment.Name = "cboPageNumbersAlignment"
        Me.cboPageNumbersAlignment.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cboPageNumbersAlignment.Size = New System.Drawing.Size(65, 21)
        Me.cboPageNumbersAlignment.TabIndex = 24
        Me.cboPageNumbersAlignment.Text = "Left"
        Me.cboPageNumbersAlignment.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Blue
        Me.cboPageNumbersAlignment.PropBag = resources.GetString("cboPageNumbersAlignment.PropBag")
        '
        'lblComma
        '
        Me.lblComma.AutoSize = True
        Me.lblComma.Location = New System.Drawing.Point(261, 75)
        Me.lblComma.Name = "lblComma"
        Me.lblComma.Size = New System.Drawing.Size(9, 19)
        Me.lblComma.TabIndex = 23
        Me.lblComma.Text = ","
        Me.lblComma.UseMnemonic = True
        '
        'lblPageNumbersInstructions
        '
        Me.lblPageNumbersInstructions.AutoSize = True
        Me.lblPageNumbersInstructions.Location = New System.Drawing.Point(51, 73)
        Me.lblPageNumbersInstructions.Name = "lblPageNumbersInstructions"
        Me.lblPageNumbersInstructions.Size = New System.Drawing.Size(143, 19)
        Me.lblPageNumbersInstructions.TabIndex = 21
        Me.lblPageNumbersInstructions.Text = "Add the page numbers to the"
        Me.lblPageNumbersInstructions.UseMnemonic = True
        '
        'cboPageNumberPosition
        '
        Me.cboPageNumberPosition.AutoSelect = True
        Me.cboPageNumberPosition.Caption = ""
        Me.cboPageNumberPosition.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPageNumberPosition.ColumnHeaders = False
        Me.cboPageNumberPosition.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.cboPageNumberPosition.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cboPageNumberPosition.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cboPageNumberPosition.ExtendRightColumn = True
        Me.cboPageNumberPosition.Images.Add(CType(resources.GetObject("cboPageNumberPosition.Images"), System.Drawing.Image))
        Me.cboPageNumberPosition.LimitToList = True
        Me.cboPageNumberPosition.Location = New System.Drawing.Point(196, 73)
        Me.cboPageNumberPosition.MatchEntryTimeout = CType(2000, Long)
        Me.cboPageNumberPosition.MaxDropDownItems = CType(5, Short)
        Me.cboPageNumberPosition.MaxLength = 32767
        Me.cboPageNumberPosition.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cboPageNumberPosition.Name = "cboPageNumberPosition"
        Me.cboPageNumberPosition.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cboPageNumberPosition.Size = New System.Drawing.Size(65, 21)
        Me.cboPageNumberPosition.TabIndex = 22
        Me.cboPageNumberPosition.Text = "Bottom"
        Me.cboPageNumberPosition.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Blue
        Me.cboPageNumberPosition.PropBag = resources.GetString("cboPageNumberPosition.PropBag")
        '
        'chkRemoveEmailHeaderWanted
        '
        Me.chkRemoveEmailHeaderWanted.AutoSize = True
        Me.chkRemoveEmailHeaderWanted.Location = New System.Drawing.Point(21, 35)
        Me.chkRemoveEmailHeaderWanted.Name = "chkRemoveEmailHeaderWanted"
        Me.chkRemoveEmailHeaderWanted.Size = New System.Drawing.Size(129, 17)
        Me.chkRemoveEmailHeaderWanted.TabIndex = 20
        Me.chkRemoveEmailHeaderWanted.Text = "Remove email header"
        Me.chkRemoveEmailHeaderWanted.UseVisualStyleBackColor = True
        '
        'chkPageNumbersWanted
        '
        Me.chkPageNumbersWanted.AutoSize = True
        Me.chkPageNumbersWanted.Location = New System.Drawing.Point(21, 55)
        Me.chkPageNumbersWanted.Name = "chkPageNumbersWanted"
        Me.chkPageNumbersWanted.Size = New System.Drawing.Size(194, 17)
        Me.chkPageNumbersWanted.TabIndex = 19
        Me.chkPageNumbersWanted.Text = "Add page numbers to printed emails"
        Me.chkPageNumbersWanted.UseVisualStyleBackColor = True
        '
        'chkIncludeAccountNameWanted
        '
        Me.chkIncludeAccountNameWanted.AutoSize = True
        Me.chkIncludeAccountNameWanted.Location = New System.Drawing.Point(21, 95)
        Me.chkIncludeAccountNameWanted.Name = "chkIncludeAccountNameWanted"
        Me.chkIncludeAccountNameWanted.Size = New System.Drawing.Size(283, 17)
        Me.chkIncludeAccountNameWanted.TabIndex = 18
        Me.chkIncludeAccountNameWanted.Text = "Include the mailbox owner name at the top of the email"
        Me.chkIncludeAccountNameWanted.UseVisualStyleBackColor = True
        '
        'grpPDFOptions
        '
        Me.grpPDFOptions.Controls.Add(Me.cmdPrintMethod)
        Me.grpPDFOptions.Location = New System.Drawing.Point(314, 12)
        Me.grpPDFOptions.Name = "grpPDFOptions"
        Me.grpPDFOptions.Size = New System.Drawing.Size(128, 52)
        Me.grpPDFOptions.TabIndex = 8
        Me.grpPDFOptions.TabStop = False
        Me.grpPDFOptions.Text = "PDF Options"
        '
        'cmdPrintMethod
        '
        Me.cmdPrintMethod.Location = New System.Drawing.Point(12, 22)
        Me.cmdPrintMethod.Name = "cmdPrintMethod"
        Me.cmdPrintMethod.Size = New System.Drawing.Size(108, 22)
        Me.cmdPrintMethod.TabIndex = 10
        Me.cmdPrintMethod.Text = "Print Settings..."
        Me.cmdPrintMethod.UseVisualStyleBackColor = True
        Me.cmdPrintMethod.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'lbl2PauseforSeconds
        '
        Me.lbl2PauseforSeconds.Location = New System.Drawing.Point(109, 117)
        Me.lbl2PauseforSeconds.Name = "lbl2PauseforSeconds"
        Me.lbl2PauseforSeconds.Size = New System.Drawing.Size(329, 21)
        Me.lbl2PauseforSeconds.TabIndex = 7
        Me.lbl2PauseforSeconds.Text = "seconds after each print job is submitted"
        Me.lbl2PauseforSeconds.UseMnemonic = True
        '
        'txtPauseForSeconds
        '
        Me.txtPauseForSeconds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPauseForSeconds.Location = New System.Drawing.Point(74, 119)
        Me.txtPauseForSeconds.Name = "txtPauseForSeconds"
        Me.txtPauseForSeconds.Size = New System.Drawing.Size(28, 18)
        Me.txtPauseForSeconds.TabIndex = 6
        Me.txtPauseForSeconds.Tag = Nothing
        Me.txtPauseForSeconds.TextDetached = True
        Me.txtPauseForSeconds.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        Me.txtPauseForSeconds.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'lbl1PauseForSeconds
        '
        Me.lbl1PauseForSeconds.Location = New System.Drawing.Point(17, 117)
        Me.lbl1PauseForSeconds.Name = "lbl1PauseForSeconds"
        Me.lbl1PauseForSeconds.Size = New System.Drawing.Size(60, 17)
        Me.lbl1PauseForSeconds.TabIndex = 3
        Me.lbl1PauseForSeconds.Text = "Pause for"
        Me.lbl1PauseForSeconds.UseMnemonic = True
        '
        'chkMarkAsReadWanted
        '
        Me.chkMarkAsReadWanted.AutoSize = True
        Me.chkMarkAsReadWanted.Location = New System.Drawing.Point(21, 15)
        Me.chkMarkAsReadWanted.Name = "chkMarkAsReadWanted"
        Me.chkMarkAsReadWanted.Size = New System.Drawing.Size(197, 17)
        Me.chkMarkAsReadWanted.TabIndex = 2
        Me.chkMarkAsReadWanted.Text = "After printing, mark the email as read"
        Me.chkMarkAsReadWanted.UseVisualStyleBackColor = True
        '
        'frmImageOptions
        '
        Me.frmImageOptions.Controls.Add(Me.chkCenterPage)
        Me.frmImageOptions.Controls.Add(Me.chkFitToResize)
        Me.frmImageOptions.Controls.Add(Me.lblImageOptions)
        Me.frmImageOptions.Location = New System.Drawing.Point(8, -2)
        Me.frmImageOptions.Name = "frmImageOptions"
        Me.frmImageOptions.Size = New System.Drawing.Size(448, 80)
        Me.frmImageOptions.TabIndex = 0
        Me.frmImageOptions.TabStop = False
        Me.frmImageOptions.Text = "Image Options"
        '
        'chkCenterPage
        '
        Me.chkCenterPage.AutoSize = True
        Me.chkCenterPage.Location = New System.Drawing.Point(256, 58)
        Me.chkCenterPage.Name = "chkCenterPage"
        Me.chkCenterPage.Size = New System.Drawing.Size(106, 17)
        Me.chkCenterPage.TabIndex = 3
        Me.chkCenterPage.Text = "Center the image"
        Me.chkCenterPage.UseVisualStyleBackColor = True
        '
        'chkFitToResize
        '
        Me.chkFitToResize.AutoSize = True
        Me.chkFitToResize.Location = New System.Drawing.Point(22, 58)
        Me.chkFitToResize.Name = "chkFitToResize"
        Me.chkFitToResize.Size = New System.Drawing.Size(175, 17)
        Me.chkFitToResize.TabIndex = 1
        Me.chkFitToResize.Text = "Resize the image to fit the page"
        Me.chkFitToResize.UseVisualStyleBackColor = True
        '
        'lblImageOptions
        '
        Me.lblImageOptions.Location = New System.Drawing.Point(18, 14)
        Me.lblImageOptions.Name = "lblImageOptions"
        Me.lblImageOptions.Size = New System.Drawing.Size(412, 46)
        Me.lblImageOptions.TabIndex = 0
        Me.lblImageOptions.Text = "The options in this section apply only to attachments with the following extension" &
    "s: JPEG, JPG, XIF, PNG, TIFF, TIF, FAX, PCX, TGA, BMP, PSD, PCD, WMF, EMF, and EF" &
    "X."
        Me.lblImageOptions.UseMnemonic = True
        '
        'frmCategorizeEmails
        '
        Me.frmCategorizeEmails.Controls.Add(Me.cboPrintEmailStatus)
        Me.frmCategorizeEmails.Controls.Add(Me.lblCategorizeEmailsPrinted)
        Me.frmCategorizeEmails.Controls.Add(Me.lblCategorizeEmailsInstructions)
        Me.frmCategorizeEmails.Controls.Add(Me.lblCategorizeEmailsWhen)
        Me.frmCategorizeEmails.Controls.Add(Me.cboDefaultCategory)
        Me.frmCategorizeEmails.Location = New System.Drawing.Point(10, 127)
        Me.frmCategorizeEmails.Name = "frmCategorizeEmails"
        Me.frmCategorizeEmails.Size = New System.Drawing.Size(448, 40)
        Me.frmCategorizeEmails.TabIndex = 12
        Me.frmCategorizeEmails.TabStop = False
        Me.frmCategorizeEmails.Text = "Assign Category"
        '
        'cboPrintEmailStatus
        '
        Me.cboPrintEmailStatus.AutoSelect = True
        Me.cboPrintEmailStatus.Caption = ""
        Me.cboPrintEmailStatus.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboPrintEmailStatus.ColumnHeaders = False
        Me.cboPrintEmailStatus.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.cboPrintEmailStatus.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cboPrintEmailStatus.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cboPrintEmailStatus.ExtendRightColumn = True
        Me.cboPrintEmailStatus.Images.Add(CType(resources.GetObject("cboPrintEmailStatus.Images"), System.Drawing.Image))
        Me.cboPrintEmailStatus.LimitToList = True
        Me.cboPrintEmailStatus.Location = New System.Drawing.Point(303, 13)
        Me.cboPrintEmailStatus.MatchEntryTimeout = CType(2000, Long)
        Me.cboPrintEmailStatus.MaxDropDownItems = CType(5, Short)
        Me.cboPrintEmailStatus.MaxLength = 32767
        Me.cboPrintEmailStatus.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cboPrintEmailStatus.Name = "cboPrintEmailStatus"
        Me.cboPrintEmailStatus.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cboPrintEmailStatus.Size = New System.Drawing.Size(100, 21)
        Me.cboPrintEmailStatus.TabIndex = 12
        Me.cboPrintEmailStatus.Text = "C1Combo1"
        Me.cboPrintEmailStatus.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Blue
        Me.cboPrintEmailStatus.PropBag = resources.GetString("cboPrintEmailStatus.PropBag")
        '
        'lblCategorizeEmailsPrinted
        '
        Me.lblCategorizeEmailsPrinted.AutoSize = True
        Me.lblCategorizeEmailsPrinted.Location = New System.Drawing.Point(403, 14)
        Me.lblCategorizeEmailsPrinted.Name = "lblCategorizeEmailsPrinted"
        Me.lblCategorizeEmailsPrinted.Size = New System.Drawing.Size(38, 19)
        Me.lblCategorizeEmailsPrinted.TabIndex = 11
        Me.lblCategorizeEmailsPrinted.Text = "printed"
        Me.lblCategorizeEmailsPrinted.UseMnemonic = True
        '
        'lblCategorizeEmailsInstructions
        '
        Me.lblCategorizeEmailsInstructions.AutoSize = True
        Me.lblCategorizeEmailsInstructions.Location = New System.Drawing.Point(3, 13)
        Me.lblCategorizeEmailsInstructions.Name = "lblCategorizeEmailsInstructions"
        Me.lblCategorizeEmailsInstructions.Size = New System.Drawing.Size(117, 19)
        Me.lblCategorizeEmailsInstructions.TabIndex = 4
        Me.lblCategorizeEmailsInstructions.Text = "Give the email category"
        Me.lblCategorizeEmailsInstructions.UseMnemonic = True
        '
        'lblCategorizeEmailsWhen
        '
        Me.lblCategorizeEmailsWhen.AutoSize = True
        Me.lblCategorizeEmailsWhen.Location = New System.Drawing.Point(270, 13)
        Me.lblCategorizeEmailsWhen.Name = "lblCategorizeEmailsWhen"
        Me.lblCategorizeEmailsWhen.Size = New System.Drawing.Size(32, 19)
        Me.lblCategorizeEmailsWhen.TabIndex = 5
        Me.lblCategorizeEmailsWhen.Text = "when"
        Me.lblCategorizeEmailsWhen.UseMnemonic = True
        '
        'cboDefaultCategory
        '
        Me.cboDefaultCategory.AutoSelect = True
        Me.cboDefaultCategory.Caption = ""
        Me.cboDefaultCategory.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cboDefaultCategory.ColumnHeaders = False
        Me.cboDefaultCategory.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.cboDefaultCategory.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.cboDefaultCategory.EditorBackColor = System.Drawing.SystemColors.Window
        Me.cboDefaultCategory.ExtendRightColumn = True
        Me.cboDefaultCategory.Images.Add(CType(resources.GetObject("cboDefaultCategory.Images"), System.Drawing.Image))
        Me.cboDefaultCategory.LimitToList = True
        Me.cboDefaultCategory.Location = New System.Drawing.Point(123, 13)
        Me.cboDefaultCategory.MatchEntryTimeout = CType(2000, Long)
        Me.cboDefaultCategory.MaxDropDownItems = CType(5, Short)
        Me.cboDefaultCategory.MaxLength = 32767
        Me.cboDefaultCategory.MouseCursor = System.Windows.Forms.Cursors.Default
        Me.cboDefaultCategory.Name = "cboDefaultCategory"
        Me.cboDefaultCategory.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.cboDefaultCategory.Size = New System.Drawing.Size(145, 21)
        Me.cboDefaultCategory.TabIndex = 10
        Me.cboDefaultCategory.Text = "C1Combo1"
        Me.cboDefaultCategory.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Blue
        Me.cboDefaultCategory.PropBag = resources.GetString("cboDefaultCategory.PropBag")
        '
        'C1DockingTabPage4
        '
        Me.C1DockingTabPage4.Controls.Add(Me.framePrintNow)
        Me.C1DockingTabPage4.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage4.Name = "C1DockingTabPage4"
        Me.C1DockingTabPage4.Size = New System.Drawing.Size(503, 379)
        Me.C1DockingTabPage4.TabIndex = 3
        Me.C1DockingTabPage4.Text = "Print &Now"
        '
        'framePrintNow
        '
        Me.framePrintNow.Controls.Add(Me.framePrintOptions)
        Me.framePrintNow.Controls.Add(Me.cmdCancel)
        Me.framePrintNow.Controls.Add(Me.lblMailProgress)
        Me.framePrintNow.Controls.Add(Me.lblFolderProgress)
        Me.framePrintNow.Controls.Add(Me.cmdPrintNow)
        Me.framePrintNow.Controls.Add(Me.cmdPrintNowChooseMultiFolder)
        Me.framePrintNow.Controls.Add(Me.cmdPrintNowChooseSingleFolder)
        Me.framePrintNow.Controls.Add(Me.lstPrintNowFolderName)
        Me.framePrintNow.Location = New System.Drawing.Point(8, 8)
        Me.framePrintNow.Name = "framePrintNow"
        Me.framePrintNow.Size = New System.Drawing.Size(450, 349)
        Me.framePrintNow.TabIndex = 0
        Me.framePrintNow.TabStop = False
        Me.framePrintNow.Text = "Print Entire Folders "
        '
        'framePrintOptions
        '
        Me.framePrintOptions.Controls.Add(Me.optPrintNowPrintEverything)
        Me.framePrintOptions.Controls.Add(Me.optPrintNowObeySettings)
        Me.framePrintOptions.Location = New System.Drawing.Point(8, 19)
        Me.framePrintOptions.Name = "framePrintOptions"
        Me.framePrintOptions.Size = New System.Drawing.Size(418, 98)
        Me.framePrintOptions.TabIndex = 14
        Me.framePrintOptions.TabStop = False
        Me.framePrintOptions.Text = "Print Options"
        '
        'optPrintNowPrintEverything
        '
        Me.optPrintNowPrintEverything.Location = New System.Drawing.Point(6, 56)
        Me.optPrintNowPrintEverything.Name = "optPrintNowPrintEverything"
        Me.optPrintNowPrintEverything.Size = New System.Drawing.Size(372, 36)
        Me.optPrintNowPrintEverything.TabIndex = 3
        Me.optPrintNowPrintEverything.TabStop = True
        Me.optPrintNowPrintEverything.Text = "Print everything in the folders selected below, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "including all emails and" &
    " attachments"
        Me.optPrintNowPrintEverything.UseVisualStyleBackColor = True
        '
        'optPrintNowObeySettings
        '
        Me.optPrintNowObeySettings.Location = New System.Drawing.Point(6, 19)
        Me.optPrintNowObeySettings.Name = "optPrintNowObeySettings"
        Me.optPrintNowObeySettings.Size = New System.Drawing.Size(373, 36)
        Me.optPrintNowObeySettings.TabIndex = 2
        Me.optPrintNowObeySettings.TabStop = True
        Me.optPrintNowObeySettings.Text = "Print according to the ""Filter"" and ""What To Print"" settings " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the ""Autoprint Incoming " &
    "Email"" tab"
        Me.optPrintNowObeySettings.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.Image = My.Resources.Resources.autoPrint
        Me.cmdCancel.Location = New System.Drawing.Point(304, 303)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(118, 26)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'lblMailProgress
        '
        Me.lblMailProgress.Location = New System.Drawing.Point(302, 233)
        Me.lblMailProgress.Name = "lblMailProgress"
        Me.lblMailProgress.Size = New System.Drawing.Size(132, 22)
        Me.lblMailProgress.TabIndex = 12
        Me.lblMailProgress.Text = "Printing email 1 of 1"
        Me.lblMailProgress.UseMnemonic = True
        '
        'lblFolderProgress
        '
        Me.lblFolderProgress.Location = New System.Drawing.Point(302, 209)
        Me.lblFolderProgress.Name = "lblFolderProgress"
        Me.lblFolderProgress.Size = New System.Drawing.Size(132, 22)
        Me.lblFolderProgress.TabIndex = 11
        Me.lblFolderProgress.Text = "Folder 1 of 1"
        Me.lblFolderProgress.UseMnemonic = True
        '
        'cmdPrintNow
        '
        Me.cmdPrintNow.Image = My.Resources.Resources.autoPrint
        Me.cmdPrintNow.Location = New System.Drawing.Point(304, 271)
        Me.cmdPrintNow.Name = "cmdPrintNow"
        Me.cmdPrintNow.Size = New System.Drawing.Size(118, 26)
        Me.cmdPrintNow.TabIndex = 10
        Me.cmdPrintNow.Text = "Print Now"
        Me.cmdPrintNow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdPrintNow.UseVisualStyleBackColor = True
        Me.cmdPrintNow.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'cmdPrintNowChooseMultiFolder
        '
        Me.cmdPrintNowChooseMultiFolder.Location = New System.Drawing.Point(298, 161)
        Me.cmdPrintNowChooseMultiFolder.Name = "cmdPrintNowChooseMultiFolder"
        Me.cmdPrintNowChooseMultiFolder.Size = New System.Drawing.Size(129, 26)
        Me.cmdPrintNowChooseMultiFolder.TabIndex = 9
        Me.cmdPrintNowChooseMultiFolder.Text = "Choose Multi Folder..."
        Me.cmdPrintNowChooseMultiFolder.UseVisualStyleBackColor = True
        Me.cmdPrintNowChooseMultiFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'cmdPrintNowChooseSingleFolder
        '
        Me.cmdPrintNowChooseSingleFolder.Location = New System.Drawing.Point(298, 130)
        Me.cmdPrintNowChooseSingleFolder.Name = "cmdPrintNowChooseSingleFolder"
        Me.cmdPrintNowChooseSingleFolder.Size = New System.Drawing.Size(129, 26)
        Me.cmdPrintNowChooseSingleFolder.TabIndex = 8
        Me.cmdPrintNowChooseSingleFolder.Text = "Choose Folder..."
        Me.cmdPrintNowChooseSingleFolder.UseVisualStyleBackColor = True
        Me.cmdPrintNowChooseSingleFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'lstPrintNowFolderName
        '
        Me.lstPrintNowFolderName.Caption = "Folders To Print"
        Me.lstPrintNowFolderName.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.lstPrintNowFolderName.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        Me.lstPrintNowFolderName.Images.Add(CType(resources.GetObject("lstPrintNowFolderName.Images"), System.Drawing.Image))
        Me.lstPrintNowFolderName.Location = New System.Drawing.Point(8, 129)
        Me.lstPrintNowFolderName.MatchEntryTimeout = CType(2000, Long)
        Me.lstPrintNowFolderName.Name = "lstPrintNowFolderName"
        Me.lstPrintNowFolderName.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstPrintNowFolderName.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstPrintNowFolderName.PreviewInfo.ZoomFactor = 75.0R
        Me.lstPrintNowFolderName.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.lstPrintNowFolderName.Size = New System.Drawing.Size(280, 214)
        Me.lstPrintNowFolderName.TabIndex = 2
        Me.lstPrintNowFolderName.Text = "C1List2"
        Me.lstPrintNowFolderName.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Blue
        Me.lstPrintNowFolderName.PropBag = resources.GetString("lstPrintNowFolderName.PropBag")
        '
        'C1DockingTabPage5
        '
        Me.C1DockingTabPage5.Controls.Add(Me.frmTempFolder)
        Me.C1DockingTabPage5.Controls.Add(Me.grpPrintEmailOptions)
        Me.C1DockingTabPage5.Controls.Add(Me.GroupExceptions)
        Me.C1DockingTabPage5.Location = New System.Drawing.Point(1, 24)
        Me.C1DockingTabPage5.Name = "C1DockingTabPage5"
        Me.C1DockingTabPage5.Size = New System.Drawing.Size(503, 379)
        Me.C1DockingTabPage5.TabIndex = 4
        Me.C1DockingTabPage5.Text = "&Exceptions"
        '
        'frmTempFolder
        '
        Me.frmTempFolder.Controls.Add(Me.cmdSaveFolder)
        Me.frmTempFolder.Controls.Add(Me.txtSaveFolder)
        Me.frmTempFolder.Controls.Add(Me.Label6)
        Me.frmTempFolder.Location = New System.Drawing.Point(7, 254)
        Me.frmTempFolder.Name = "frmTempFolder"
        Me.frmTempFolder.Size = New System.Drawing.Size(452, 78)
        Me.frmTempFolder.TabIndex = 3
        Me.frmTempFolder.TabStop = False
        Me.frmTempFolder.Text = "Temp Folder"
        Me.frmTempFolder.Visible = False
        '
        'cmdSaveFolder
        '
        Me.cmdSaveFolder.Location = New System.Drawing.Point(330, 43)
        Me.cmdSaveFolder.Name = "cmdSaveFolder"
        Me.cmdSaveFolder.Size = New System.Drawing.Size(108, 26)
        Me.cmdSaveFolder.TabIndex = 8
        Me.cmdSaveFolder.Text = "Select Folder..."
        Me.cmdSaveFolder.UseVisualStyleBackColor = True
        Me.cmdSaveFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'txtSaveFolder
        '
        Me.txtSaveFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSaveFolder.Location = New System.Drawing.Point(20, 50)
        Me.txtSaveFolder.Name = "txtSaveFolder"
        Me.txtSaveFolder.Size = New System.Drawing.Size(302, 18)
        Me.txtSaveFolder.TabIndex = 7
        Me.txtSaveFolder.Tag = Nothing
        Me.txtSaveFolder.TextDetached = True
        Me.txtSaveFolder.VisualStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        Me.txtSaveFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(13, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(434, 33)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Printing attachments requires a temp folder.  If  you have problems printing atta" &
    "chments, specifying a specific temp folder should help."
        Me.Label6.UseMnemonic = True
        '
        'grpPrintEmailOptions
        '
        Me.grpPrintEmailOptions.Controls.Add(Me.lblPrintEmailOptions)
        Me.grpPrintEmailOptions.Controls.Add(Me.chkPrintWithOutlook)
        Me.grpPrintEmailOptions.Location = New System.Drawing.Point(7, 153)
        Me.grpPrintEmailOptions.Name = "grpPrintEmailOptions"
        Me.grpPrintEmailOptions.Size = New System.Drawing.Size(452, 97)
        Me.grpPrintEmailOptions.TabIndex = 1
        Me.grpPrintEmailOptions.TabStop = False
        Me.grpPrintEmailOptions.Text = "Print Email Options"
        '
        'lblPrintEmailOptions
        '
        Me.lblPrintEmailOptions.Location = New System.Drawing.Point(11, 14)
        Me.lblPrintEmailOptions.Name = "lblPrintEmailOptions"
        Me.lblPrintEmailOptions.Size = New System.Drawing.Size(435, 62)
        Me.lblPrintEmailOptions.TabIndex = 4
        Me.lblPrintEmailOptions.Text = resources.GetString("lblPrintEmailOptions.Text")
        Me.lblPrintEmailOptions.UseMnemonic = True
        '
        'chkPrintWithOutlook
        '
        Me.chkPrintWithOutlook.Location = New System.Drawing.Point(11, 76)
        Me.chkPrintWithOutlook.Name = "chkPrintWithOutlook"
        Me.chkPrintWithOutlook.Size = New System.Drawing.Size(406, 19)
        Me.chkPrintWithOutlook.TabIndex = 3
        Me.chkPrintWithOutlook.Text = "Use Outlook when printing email items instead of the built in routines"
        Me.chkPrintWithOutlook.UseVisualStyleBackColor = True
        '
        'GroupExceptions
        '
        Me.GroupExceptions.Controls.Add(Me.lblExceptionInstructions)
        Me.GroupExceptions.Controls.Add(Me.txtExceptionsList)
        Me.GroupExceptions.Controls.Add(Me.lblExceptionsList)
        Me.GroupExceptions.Location = New System.Drawing.Point(7, 4)
        Me.GroupExceptions.Name = "GroupExceptions"
        Me.GroupExceptions.Size = New System.Drawing.Size(452, 143)
        Me.GroupExceptions.TabIndex = 0
        Me.GroupExceptions.TabStop = False
        Me.GroupExceptions.Text = "Printing Exceptions"
        '
        'lblExceptionInstructions
        '
        Me.lblExceptionInstructions.ForeColor = System.Drawing.Color.Black
        Me.lblExceptionInstructions.Location = New System.Drawing.Point(11, 16)
        Me.lblExceptionInstructions.Name = "lblExceptionInstructions"
        Me.lblExceptionInstructions.Size = New System.Drawing.Size(434, 78)
        Me.lblExceptionInstructions.TabIndex = 13
        Me.lblExceptionInstructions.Text = resources.GetString("lblExceptionInstructions.Text")
        Me.lblExceptionInstructions.UseMnemonic = True
        '
        'txtExceptionsList
        '
        Me.txtExceptionsList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExceptionsList.Location = New System.Drawing.Point(13, 113)
        Me.txtExceptionsList.Name = "txtExceptionsList"
        Me.txtExceptionsList.Size = New System.Drawing.Size(414, 18)
        Me.txtExceptionsList.TabIndex = 11
        Me.txtExceptionsList.Tag = Nothing
        Me.txtExceptionsList.TextDetached = True
        '
        'lblExceptionsList
        '
        Me.lblExceptionsList.ForeColor = System.Drawing.Color.Black
        Me.lblExceptionsList.Location = New System.Drawing.Point(12, 90)
        Me.lblExceptionsList.Name = "lblExceptionsList"
        Me.lblExceptionsList.Size = New System.Drawing.Size(150, 19)
        Me.lblExceptionsList.TabIndex = 10
        Me.lblExceptionsList.Text = "Files or file types to exclude:"
        Me.lblExceptionsList.UseMnemonic = True
        '
        'UC1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.vsIndexTab1)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "UC1"
        Me.Size = New System.Drawing.Size(505, 404)
        CType(Me.vsIndexTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.vsIndexTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.C1DockingTabPage1.PerformLayout()
        Me.frmIncomingFilterRules.ResumeLayout(False)
        Me.frmIncomingFilterRules.PerformLayout()
        Me.frmIncomingWhatToPrint.ResumeLayout(False)
        Me.frmIncomingWhatToPrint.PerformLayout()
        CType(Me.txtPrintAttachmentsFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFilterTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFilterSenderAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSender, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSubject, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmIncomingFolder.ResumeLayout(False)
        CType(Me.lstFolderName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdChooseMultiFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdChooseSingleFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage3.ResumeLayout(False)
        Me.frmPrinterAndPageSetup.ResumeLayout(False)
        Me.frmPrinterAndPageSetup.PerformLayout()
        CType(Me.cmdPrinterPageSetup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameMarkAsReadWanted.ResumeLayout(False)
        Me.frameMarkAsReadWanted.PerformLayout()
        CType(Me.cboPageNumbersAlignment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPageNumberPosition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPDFOptions.ResumeLayout(False)
        CType(Me.cmdPrintMethod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPauseForSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmImageOptions.ResumeLayout(False)
        Me.frmImageOptions.PerformLayout()
        Me.frmCategorizeEmails.ResumeLayout(False)
        Me.frmCategorizeEmails.PerformLayout()
        CType(Me.cboPrintEmailStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboDefaultCategory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage4.ResumeLayout(False)
        Me.framePrintNow.ResumeLayout(False)
        Me.framePrintOptions.ResumeLayout(False)
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPrintNow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPrintNowChooseMultiFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPrintNowChooseSingleFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstPrintNowFolderName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage5.ResumeLayout(False)
        Me.frmTempFolder.ResumeLayout(False)
        CType(Me.cmdSaveFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSaveFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPrintEmailOptions.ResumeLayout(False)
        Me.GroupExceptions.ResumeLayout(False)
        CType(Me.txtExceptionsList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
