' Declares a Windows Forms user control for a settings page. It is exposed to COM under a fixed
' ProgId and implements the engine's IModulePropAPI. It holds the designer-created labels,
' buttons, combos, check boxes and group boxes, plus the state fields shared by the class's
' partial parts. Construction builds the controls, and Dispose releases the designer component
' container before the base control.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ElnetoInterfaceEngine.clsTools
Imports ElnetoInterfaceEngine.CConstants
Imports ElnetoInterfaceEngine.CEngineState
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports ElnetoShared
Imports ElnetoInterfaceEngine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), ProgId("UC1_NET.UC1")> Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements ElnetoInterfaceEngine.IModulePropAPI

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the class attach to these controls' events through
    ''' Handles clauses; each field stays Nothing until the controls are built.
    ''' </summary>
    Friend WithEvents lblMailProgress As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents lblFolderProgress As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents Label2 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents grpPDFOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrintMethod As C1.Win.C1Input.C1Button
    Friend WithEvents frmPrinterAndPageSetup As System.Windows.Forms.GroupBox
    Friend WithEvents C1DockingTabPage5 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupExceptions As System.Windows.Forms.GroupBox
    Friend WithEvents txtExceptionsList As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblExceptionsList As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents lblExceptionInstructions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cmdCancel As C1.Win.C1Input.C1Button
    Friend WithEvents grpPrintEmailOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkPrintWithOutlook As System.Windows.Forms.CheckBox
    Friend WithEvents lblPrintEmailOptions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents chkAutomaticallyPrintIncomingEmail As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeAccountNameWanted As System.Windows.Forms.CheckBox
    Friend WithEvents frmTempFolder As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSaveFolder As C1.Win.C1Input.C1Button
    Friend WithEvents txtSaveFolder As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label6 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents chkRemoveEmailHeaderWanted As System.Windows.Forms.CheckBox
    Friend WithEvents chkPageNumbersWanted As System.Windows.Forms.CheckBox
    Friend WithEvents frmCategorizeEmails As System.Windows.Forms.GroupBox
    Friend WithEvents lblCategorizeEmailsInstructions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents lblCategorizeEmailsWhen As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboDefaultCategory As C1.Win.C1List.C1Combo
    Friend WithEvents lblCategorizeEmailsPrinted As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboPrintEmailStatus As C1.Win.C1List.C1Combo
    Friend WithEvents cmdPrinterPageSetup As C1.Win.C1Input.C1Button
    Friend WithEvents lblPrinterPageSetupInstructions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboPageNumbersAlignment As C1.Win.C1List.C1Combo
    Friend WithEvents lblComma As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents lblPageNumbersInstructions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboPageNumberPosition As C1.Win.C1List.C1Combo
    Friend WithEvents framePrintOptions As System.Windows.Forms.GroupBox
    Friend WithEvents optPrintNowPrintEverything As System.Windows.Forms.RadioButton
    Friend WithEvents optPrintNowObeySettings As System.Windows.Forms.RadioButton
    Friend WithEvents C1SuperLabel4 As C1.Win.C1SuperTooltip.C1SuperLabel

    ''' <summary>
    ''' Fixed section and display names for this module; being constants, they cannot change at run
    ''' time.
    ''' </summary>
    Private Const m_section As String = "AutoPrint"
    Private Const m_friendlyName As String = "Auto Print"
    ''' <summary>
    ''' -2147483647 is 0x80000001 read as a signed 32-bit integer, the predefined Windows handle
    ''' value for the current-user registry hive.
    ''' </summary>
    Private Const HKEY_CURRENT_USER As Integer = -2147483647

    ''' <summary>
    ''' Typed as Object, so any member calls made on it are late-bound and resolve only at run time.
    ''' </summary>
    Dim m_host As Object
    Private m_isDirty As Boolean
    Private m_initializing As Boolean
    ''' <summary>
    ''' Both maps are keyed by string, so Add throws on a duplicate key while indexer assignment
    ''' silently replaces the earlier entry.
    ''' </summary>
    Private m_synchronizeFolderList As Dictionary(Of String, CFolder)
    Private m_printNowFolderList As Dictionary(Of String, CFolder)
    Private m_lastHotHelp As String
    Private m_errorState As String

    Private m_helpTexts As Dictionary(Of String, String)
    Private m_langStrings As Dictionary(Of String, String)
    Private m_cancelWanted As Boolean

    ''' <summary>
    ''' Starts True, unlike the other Boolean fields here, which start False by default.
    ''' </summary>
    Private m_CheckFolderList As Boolean = True

#Region "Host Interface Functions"
    ''' <summary>
    ''' Returns the handle of the current foreground window as an Integer.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" () As Integer

    ''' <summary>
    ''' ANSI variant: the caller passes a preallocated string buffer and its length in characters.
    ''' The return is the long path's length, larger than the buffer when it is too small, and zero
    ''' on failure.
    ''' </summary>
    Private Declare Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Integer) As Integer

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any WithEvents control field is used, since those fields
    ''' are Nothing until then.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the designer created no container. It is disposed only
            ' when present and only on an explicit Dispose call, not from a finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base control is released even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
