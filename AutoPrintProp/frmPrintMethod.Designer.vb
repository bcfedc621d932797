<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintMethod
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents FramePrintMethods As System.Windows.Forms.GroupBox
#End Region 
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintMethod))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FramePrintMethods = New System.Windows.Forms.GroupBox()
        Me.optAdobe = New System.Windows.Forms.RadioButton()
        Me.optBuiltIn = New System.Windows.Forms.RadioButton()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.cmdOK = New C1.Win.C1Input.C1Button()
        Me.cmdCancel = New C1.Win.C1Input.C1Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Picture1 = New System.Windows.Forms.Panel()
        Me.optResizeNone = New System.Windows.Forms.RadioButton()
        Me.optResizeScale = New System.Windows.Forms.RadioButton()
        Me.optResizeReduce = New System.Windows.Forms.RadioButton()
        Me.GroupBoxDPI = New System.Windows.Forms.GroupBox()
        Me.opt300DPI = New System.Windows.Forms.RadioButton()
        Me.opt200DPI = New System.Windows.Forms.RadioButton()
        Me.FramePrintMethods.SuspendLayout()
        CType(Me.cmdOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.GroupBoxDPI.SuspendLayout()
        Me.SuspendLayout()
        '
        'FramePrintMethods
        '
        Me.FramePrintMethods.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.FramePrintMethods.Controls.Add(Me.optAdobe)
        Me.FramePrintMethods.Controls.Add(Me.optBuiltIn)
        Me.FramePrintMethods.Controls.Add(Me.lblInstructions)
        Me.FramePrintMethods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePrintMethods.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramePrintMethods.Location = New System.Drawing.Point(13, 13)
        Me.FramePrintMethods.Name = "FramePrintMethods"
        Me.FramePrintMethods.Padding = New System.Windows.Forms.Padding(0)
        Me.FramePrintMethods.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePrintMethods.Size = New System.Drawing.Size(324, 137)
        Me.FramePrintMethods.TabIndex = 2
        Me.FramePrintMethods.TabStop = False
        Me.FramePrintMethods.Text = "Print Method"
        '
        'optAdobe
        '
        Me.optAdobe.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.optAdobe.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAdobe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAdobe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAdobe.Location = New System.Drawing.Point(34, 86)
        Me.optAdobe.Name = "optAdobe"
        Me.optAdobe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAdobe.Size = New System.Drawing.Size(241, 16)
        Me.optAdobe.TabIndex = 9
        Me.optAdobe.TabStop = True
        Me.optAdobe.Text = "Use Basic Method"
        Me.optAdobe.UseVisualStyleBackColor = False
        '
        'optBuiltIn
        '
        Me.optBuiltIn.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.optBuiltIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.optBuiltIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBuiltIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBuiltIn.Location = New System.Drawing.Point(34, 108)
        Me.optBuiltIn.Name = "optBuiltIn"
        Me.optBuiltIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optBuiltIn.Size = New System.Drawing.Size(161, 15)
        Me.optBuiltIn.TabIndex = 8
        Me.optBuiltIn.TabStop = True
        Me.optBuiltIn.Text = "Use Built In Routines"
        Me.optBuiltIn.UseVisualStyleBackColor = False
        '
        'lblInstructions
        '
        Me.lblInstructions.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInstructions.Location = New System.Drawing.Point(15, 24)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInstructions.Size = New System.Drawing.Size(294, 58)
        Me.lblInstructions.TabIndex = 7
        Me.lblInstructions.Text = "Here you can change how the add-in selects the method of printing PDF attachments" & _
    ".  This does not normally need to be changed, but is here in case you experience " & _
    "problems with PDF attachments."
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(66, 320)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 22)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        Me.cmdOK.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(179, 320)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 22)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Picture1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 153)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(324, 91)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Resizing Options"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Picture1.Controls.Add(Me.optResizeNone)
        Me.Picture1.Controls.Add(Me.optResizeScale)
        Me.Picture1.Controls.Add(Me.optResizeReduce)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(5, 17)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(312, 67)
        Me.Picture1.TabIndex = 4
        Me.Picture1.TabStop = True
        '
        'optResizeNone
        '
        Me.optResizeNone.AutoSize = True
        Me.optResizeNone.Location = New System.Drawing.Point(29, 6)
        Me.optResizeNone.Name = "optResizeNone"
        Me.optResizeNone.Size = New System.Drawing.Size(129, 18)
        Me.optResizeNone.TabIndex = 10
        Me.optResizeNone.TabStop = True
        Me.optResizeNone.Text = "Do not resize the PDF"
        Me.optResizeNone.UseVisualStyleBackColor = True
        '
        'optResizeScale
        '
        Me.optResizeScale.AutoSize = True
        Me.optResizeScale.Location = New System.Drawing.Point(29, 44)
        Me.optResizeScale.Name = "optResizeScale"
        Me.optResizeScale.Size = New System.Drawing.Size(220, 18)
        Me.optResizeScale.TabIndex = 9
        Me.optResizeScale.TabStop = True
        Me.optResizeScale.Text = "Scale the PDF up or down to fit the page"
        Me.optResizeScale.UseVisualStyleBackColor = True
        '
        'optResizeReduce
        '
        Me.optResizeReduce.AutoSize = True
        Me.optResizeReduce.Location = New System.Drawing.Point(29, 25)
        Me.optResizeReduce.Name = "optResizeReduce"
        Me.optResizeReduce.Size = New System.Drawing.Size(171, 18)
        Me.optResizeReduce.TabIndex = 8
        Me.optResizeReduce.TabStop = True
        Me.optResizeReduce.Text = "Reduce the PDF to fit the page"
        Me.optResizeReduce.UseVisualStyleBackColor = True
        '
        'GroupBoxDPI
        '
        Me.GroupBoxDPI.Controls.Add(Me.opt300DPI)
        Me.GroupBoxDPI.Controls.Add(Me.opt200DPI)
        Me.GroupBoxDPI.Location = New System.Drawing.Point(17, 252)
        Me.GroupBoxDPI.Name = "GroupBoxDPI"
        Me.GroupBoxDPI.Size = New System.Drawing.Size(319, 62)
        Me.GroupBoxDPI.TabIndex = 10
        Me.GroupBoxDPI.TabStop = False
        Me.GroupBoxDPI.Text = "DPI"
        '
        'opt300DPI
        '
        Me.opt300DPI.AutoSize = True
        Me.opt300DPI.Location = New System.Drawing.Point(30, 34)
        Me.opt300DPI.Name = "opt300DPI"
        Me.opt300DPI.Size = New System.Drawing.Size(61, 18)
        Me.opt300DPI.TabIndex = 1
        Me.opt300DPI.TabStop = True
        Me.opt300DPI.Text = "300 DPI"
        Me.opt300DPI.UseVisualStyleBackColor = True
        '
        'opt200DPI
        '
        Me.opt200DPI.AutoSize = True
        Me.opt200DPI.Location = New System.Drawing.Point(30, 16)
        Me.opt200DPI.Name = "opt200DPI"
        Me.opt200DPI.Size = New System.Drawing.Size(61, 18)
        Me.opt200DPI.TabIndex = 0
        Me.opt200DPI.TabStop = True
        Me.opt200DPI.Text = "200 DPI"
        Me.opt200DPI.UseVisualStyleBackColor = True
        '
        'frmPrintMethod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(351, 354)
        Me.Controls.Add(Me.GroupBoxDPI)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.FramePrintMethods)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmPrintMethod"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PDF Options (Advanced)"
        Me.FramePrintMethods.ResumeLayout(False)
        CType(Me.cmdOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.GroupBoxDPI.ResumeLayout(False)
        Me.GroupBoxDPI.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As C1.Win.C1Input.C1Button
    Friend WithEvents cmdCancel As C1.Win.C1Input.C1Button
    Public WithEvents optAdobe As System.Windows.Forms.RadioButton
    Public WithEvents optBuiltIn As System.Windows.Forms.RadioButton
    Public WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Friend WithEvents optResizeNone As System.Windows.Forms.RadioButton
    Friend WithEvents optResizeScale As System.Windows.Forms.RadioButton
    Friend WithEvents optResizeReduce As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxDPI As System.Windows.Forms.GroupBox
    Friend WithEvents opt200DPI As System.Windows.Forms.RadioButton
    Friend WithEvents opt300DPI As System.Windows.Forms.RadioButton
End Class
