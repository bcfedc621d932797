Partial Class UC1
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents vsIndexTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage3 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage4 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents frmIncomingWhatToPrint As System.Windows.Forms.GroupBox
    Friend WithEvents frmIncomingFilterRules As System.Windows.Forms.GroupBox
    Friend WithEvents frmIncomingFolder As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChooseMultiFolder As C1.Win.C1Input.C1Button
    Friend WithEvents cmdChooseSingleFolder As C1.Win.C1Input.C1Button
    Friend WithEvents lstFolderName As C1.Win.C1List.C1List
    Friend WithEvents optFilterAllEmails As System.Windows.Forms.RadioButton
    Friend WithEvents txtSubject As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkFilterTo As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterSenderAddress As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterSender As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterSubject As System.Windows.Forms.CheckBox
    Friend WithEvents optFilterOnlyThose As System.Windows.Forms.RadioButton
    Friend WithEvents txtPrintAttachmentsFilter As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkPrintAttachmentsWanted As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintEmailWanted As System.Windows.Forms.CheckBox
    Friend WithEvents txtFilterTo As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtFilterSenderAddress As C1.Win.C1Input.C1TextBox
    Friend WithEvents txtSender As C1.Win.C1Input.C1TextBox
    Friend WithEvents frmImageOptions As System.Windows.Forms.GroupBox
    Friend WithEvents frameMarkAsReadWanted As System.Windows.Forms.GroupBox
    Friend WithEvents chkFitToResize As System.Windows.Forms.CheckBox
    Friend WithEvents lblImageOptions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents chkCenterPage As System.Windows.Forms.CheckBox
    Friend WithEvents lbl2PauseforSeconds As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents txtPauseForSeconds As C1.Win.C1Input.C1TextBox
    Friend WithEvents lbl1PauseForSeconds As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents chkMarkAsReadWanted As System.Windows.Forms.CheckBox
    Friend WithEvents framePrintNow As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrintNow As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPrintNowChooseMultiFolder As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPrintNowChooseSingleFolder As C1.Win.C1Input.C1Button
    Friend WithEvents lstPrintNowFolderName As C1.Win.C1List.C1List
End Class
