<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPrinterPageSetups
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrinterPageSetups))
        Me.grpPrinterPageEmails = New System.Windows.Forms.GroupBox()
        Me.cmdEmailPrinterSetup = New C1.Win.C1Input.C1Button()
        Me.cmdEmailPageSetup = New C1.Win.C1Input.C1Button()
        Me.lblPageSetupEmails = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.grpPrinterPageAttachments = New System.Windows.Forms.GroupBox()
        Me.cmdPrinterSetup = New C1.Win.C1Input.C1Button()
        Me.cmdPageSetup = New C1.Win.C1Input.C1Button()
        Me.lblPageSetup = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.cmdExit = New C1.Win.C1Input.C1Button()
        Me.grpPrinterPageEmails.SuspendLayout()
        CType(Me.cmdEmailPrinterSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdEmailPageSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPrinterPageAttachments.SuspendLayout()
        CType(Me.cmdPrinterSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPageSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdExit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpPrinterPageEmails
        '
        Me.grpPrinterPageEmails.Controls.Add(Me.cmdEmailPrinterSetup)
        Me.grpPrinterPageEmails.Controls.Add(Me.cmdEmailPageSetup)
        Me.grpPrinterPageEmails.Controls.Add(Me.lblPageSetupEmails)
        Me.grpPrinterPageEmails.Location = New System.Drawing.Point(10, 10)
        Me.grpPrinterPageEmails.Name = "grpPrinterPageEmails"
        Me.grpPrinterPageEmails.Size = New System.Drawing.Size(337, 103)
        Me.grpPrinterPageEmails.TabIndex = 18
        Me.grpPrinterPageEmails.TabStop = False
        Me.grpPrinterPageEmails.Text = "Emails"
        '
        'cmdEmailPrinterSetup
        '
        Me.cmdEmailPrinterSetup.Location = New System.Drawing.Point(186, 54)
        Me.cmdEmailPrinterSetup.Name = "cmdEmailPrinterSetup"
        Me.cmdEmailPrinterSetup.Size = New System.Drawing.Size(132, 26)
        Me.cmdEmailPrinterSetup.TabIndex = 19
        Me.cmdEmailPrinterSetup.Text = "Email Printer Setup..."
        Me.cmdEmailPrinterSetup.UseVisualStyleBackColor = True
        Me.cmdEmailPrinterSetup.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdEmailPageSetup
        '
        Me.cmdEmailPageSetup.Location = New System.Drawing.Point(186, 22)
        Me.cmdEmailPageSetup.Name = "cmdEmailPageSetup"
        Me.cmdEmailPageSetup.Size = New System.Drawing.Size(132, 26)
        Me.cmdEmailPageSetup.TabIndex = 18
        Me.cmdEmailPageSetup.Text = "Email Page Setup..."
        Me.cmdEmailPageSetup.UseVisualStyleBackColor = True
        Me.cmdEmailPageSetup.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblPageSetupEmails
        '
        Me.lblPageSetupEmails.Location = New System.Drawing.Point(14, 28)
        Me.lblPageSetupEmails.Name = "lblPageSetupEmails"
        Me.lblPageSetupEmails.Size = New System.Drawing.Size(178, 58)
        Me.lblPageSetupEmails.TabIndex = 14
        Me.lblPageSetupEmails.Text = "Change the margins, page orientation, the paper size (and source) as well as the " & _
    "printer:"
        Me.lblPageSetupEmails.UseMnemonic = True
        '
        'grpPrinterPageAttachments
        '
        Me.grpPrinterPageAttachments.Controls.Add(Me.cmdPrinterSetup)
        Me.grpPrinterPageAttachments.Controls.Add(Me.cmdPageSetup)
        Me.grpPrinterPageAttachments.Controls.Add(Me.lblPageSetup)
        Me.grpPrinterPageAttachments.Location = New System.Drawing.Point(10, 124)
        Me.grpPrinterPageAttachments.Name = "grpPrinterPageAttachments"
        Me.grpPrinterPageAttachments.Size = New System.Drawing.Size(337, 96)
        Me.grpPrinterPageAttachments.TabIndex = 19
        Me.grpPrinterPageAttachments.TabStop = False
        Me.grpPrinterPageAttachments.Text = "Attachments"
        '
        'cmdPrinterSetup
        '
        Me.cmdPrinterSetup.Location = New System.Drawing.Point(200, 52)
        Me.cmdPrinterSetup.Name = "cmdPrinterSetup"
        Me.cmdPrinterSetup.Size = New System.Drawing.Size(115, 26)
        Me.cmdPrinterSetup.TabIndex = 17
        Me.cmdPrinterSetup.Text = "Printer Setup..."
        Me.cmdPrinterSetup.UseVisualStyleBackColor = True
        Me.cmdPrinterSetup.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdPageSetup
        '
        Me.cmdPageSetup.Location = New System.Drawing.Point(200, 21)
        Me.cmdPageSetup.Name = "cmdPageSetup"
        Me.cmdPageSetup.Size = New System.Drawing.Size(115, 26)
        Me.cmdPageSetup.TabIndex = 16
        Me.cmdPageSetup.Text = "Page Setup..."
        Me.cmdPageSetup.UseVisualStyleBackColor = True
        Me.cmdPageSetup.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblPageSetup
        '
        Me.lblPageSetup.Location = New System.Drawing.Point(15, 25)
        Me.lblPageSetup.Name = "lblPageSetup"
        Me.lblPageSetup.Size = New System.Drawing.Size(178, 58)
        Me.lblPageSetup.TabIndex = 14
        Me.lblPageSetup.Text = "Change the margins, page orientation, the paper size (and source) as well as the " & _
    "printer:"
        Me.lblPageSetup.UseMnemonic = True
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(256, 271)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(89, 23)
        Me.cmdExit.TabIndex = 20
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = True
        Me.cmdExit.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'frmPrinterPageSetups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(358, 312)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.grpPrinterPageAttachments)
        Me.Controls.Add(Me.grpPrinterPageEmails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrinterPageSetups"
        Me.Text = "Printer Page Setups"
        Me.grpPrinterPageEmails.ResumeLayout(False)
        CType(Me.cmdEmailPrinterSetup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdEmailPageSetup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPrinterPageAttachments.ResumeLayout(False)
        CType(Me.cmdPrinterSetup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPageSetup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdExit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpPrinterPageEmails As System.Windows.Forms.GroupBox
    Friend WithEvents cmdEmailPrinterSetup As C1.Win.C1Input.C1Button
    Friend WithEvents cmdEmailPageSetup As C1.Win.C1Input.C1Button
    Friend WithEvents lblPageSetupEmails As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents grpPrinterPageAttachments As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrinterSetup As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPageSetup As C1.Win.C1Input.C1Button
    Friend WithEvents lblPageSetup As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cmdExit As C1.Win.C1Input.C1Button
#End Region
End Class
