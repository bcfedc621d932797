<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintHTML
    Inherits System.Windows.Forms.Form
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
    Public WithEvents txtAcrobatDDE As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintHTML))
        Me.txtAcrobatDDE2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.WorkspaceViewer1 = New Atalasoft.Imaging.WinControls.WorkspaceViewer
        Me.SuspendLayout()
        '
        'txtAcrobatDDE2
        '
        Me.txtAcrobatDDE2.Location = New System.Drawing.Point(20, 88)
        Me.txtAcrobatDDE2.Name = "txtAcrobatDDE2"
        Me.txtAcrobatDDE2.Size = New System.Drawing.Size(242, 20)
        Me.txtAcrobatDDE2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Printing..."
        '
        'WorkspaceViewer1
        '
        Me.WorkspaceViewer1.DisplayProfile = Nothing
        Me.WorkspaceViewer1.Location = New System.Drawing.Point(148, 40)
        Me.WorkspaceViewer1.Magnifier.BackColor = System.Drawing.Color.White
        Me.WorkspaceViewer1.Magnifier.BorderColor = System.Drawing.Color.Black
        Me.WorkspaceViewer1.Magnifier.Size = New System.Drawing.Size(100, 100)
        Me.WorkspaceViewer1.Name = "WorkspaceViewer1"
        Me.WorkspaceViewer1.OutputProfile = Nothing
        Me.WorkspaceViewer1.Selection = Nothing
        Me.WorkspaceViewer1.Size = New System.Drawing.Size(53, 36)
        Me.WorkspaceViewer1.TabIndex = 2
        Me.WorkspaceViewer1.Text = "WorkspaceViewer1"
        '
        'frmPrintHTML
        '
        Me.ClientSize = New System.Drawing.Size(284, 172)
        Me.Controls.Add(Me.WorkspaceViewer1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtAcrobatDDE2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintHTML"
        Me.Text = "Elneto Software Print Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtAcrobatDDE2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WorkspaceViewer1 As Atalasoft.Imaging.WinControls.WorkspaceViewer
#End Region
End Class
