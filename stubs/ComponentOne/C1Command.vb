' Stand-in for ComponentOne's C1Command docking tabs (not served here): the members that
' AutoPrintProp's designers set and its code calls, on the WinForms controls they resemble.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    Public Enum VisualStyle
        Custom
        Office2007Blue
    End Enum

    ''' <summary>The designer sets the tab style only by number.</summary>
    Public Enum TabStyleEnum
        [Default] = 0
    End Enum

    ''' <summary>A tab control with the vendor's style settings.</summary>
    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Public Property TabsSpacing As Integer
        Public Property TabStyle As TabStyleEnum
        Public Property TabTextAlignment As StringAlignment
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        ''' <summary>A TabControl shows every tab, so the selected one is always in view.</summary>
        Public Sub ScrollToSelectedTab()
        End Sub

        Private Sub Init() Implements ISupportInitialize.BeginInit, ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A tab page with a caption of its own.</summary>
    Public Class C1DockingTabPage
        Inherits TabPage

        Public Property CaptionText As String
    End Class

End Namespace
