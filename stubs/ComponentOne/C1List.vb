' Stand-in for ComponentOne's C1List controls (not served here): the members that
' AutoPrintProp's designers set and its code calls, on the WinForms controls they resemble.
' C1List and C1Combo declare their common members each: one is a ListBox, the other a ComboBox.
Imports System.ComponentModel

Namespace C1.Win.C1List

    Public Enum DataModeEnum
        AddItem
    End Enum

    Public Enum VisualStyle
        Office2010Blue
    End Enum

    ''' <summary>The print preview settings the designer sets on a list.</summary>
    Public Class PreviewInfo
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double
    End Class

    ''' <summary>A list box filled item by item through AddItem.</summary>
    Public Class C1List
        Inherits ListBox
        Implements ISupportInitialize

        Public Property Caption As String
        Public Property DataMode As DataModeEnum
        Public Property ColumnHeaders As Boolean
        Public Property ExtendRightColumn As Boolean
        Public Property DeadAreaBackColor As Color
        Public Property RowSubDividerColor As Color
        Public Property MatchEntryTimeout As Long
        Public Property VisualStyle As VisualStyle
        Public Property PropBag As String
        Public ReadOnly Property Images As New List(Of Image)
        Public ReadOnly Property PreviewInfo As New PreviewInfo

        Public Sub AddItem(ByVal theItem As String)
            Items.Add(theItem)
        End Sub

        Public Sub ClearItems()
            Items.Clear()
        End Sub

        Private Sub Init() Implements ISupportInitialize.BeginInit, ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A combo box filled item by item through AddItem.</summary>
    Public Class C1Combo
        Inherits ComboBox
        Implements ISupportInitialize

        Public Property Caption As String
        Public Property DataMode As DataModeEnum
        Public Property AutoSelect As Boolean
        Public Property CharacterCasing As CharacterCasing
        Public Property ColumnHeaders As Boolean
        Public Property ExtendRightColumn As Boolean
        Public Property LimitToList As Boolean
        Public Property DeadAreaBackColor As Color
        Public Property EditorBackColor As Color
        Public Property RowSubDividerColor As Color
        Public Property MatchEntryTimeout As Long
        Public Property MouseCursor As Cursor
        Public Property VisualStyle As VisualStyle
        Public Property PropBag As String
        Public ReadOnly Property Images As New List(Of Image)

        Public Sub AddItem(ByVal theItem As String)
            Items.Add(theItem)
        End Sub

        Public Sub ClearItems()
            Items.Clear()
        End Sub

        Private Sub Init() Implements ISupportInitialize.BeginInit, ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
