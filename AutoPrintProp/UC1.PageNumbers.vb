Imports ElnetoShared.CYSUtil
Imports ElnetoInterfaceEngine.YSTools
Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.AutoPrintProp

Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements IModulePropAPI

    ''' <summary>
    ''' Items are added before Text is set, so the stored or default value can match an existing
    ''' choice.
    ''' </summary>
    Private Sub LoadPageNumberPositions()
        m_initializing = True
        cboPageNumberPosition.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        cboPageNumberPosition.ExtendRightColumn = True
        ' Clearing first means a repeated load does not duplicate the choices.
        cboPageNumberPosition.ClearItems()

        ' Add the Top and Bottom choices.  (These are in English here but these COULD be stored elsewhere and translated right about here)
        cboPageNumberPosition.AddItem("Top")
        cboPageNumberPosition.AddItem("Bottom")

        ' Select the last value selected by this workstation by default
        cboPageNumberPosition.Text = GetSetting(YSUtil_GetAppTitle(), m_section, "PageNumberPosition", "Bottom")
        ' Cleared only after Text is assigned, so that assignment happens while the flag is still
        ' set.
        m_initializing = False
    End Sub

    Private Sub LoadPageNumberAlignments()
        m_initializing = True
        cboPageNumbersAlignment.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        cboPageNumbersAlignment.ExtendRightColumn = True
        cboPageNumbersAlignment.ClearItems()

        ' Add the Left, Right, Center choices. (These are in English here but these COULD be stored 
        ' elsewhere and translated right about here)
        cboPageNumbersAlignment.AddItem("Left")
        cboPageNumbersAlignment.AddItem("Right")
        cboPageNumbersAlignment.AddItem("Center")

        ' Select the last value selected by this workstation by default
        cboPageNumbersAlignment.Text = GetSetting(YSUtil_GetAppTitle(), m_section, "PageNumberAlignment", "Center")
        m_initializing = False
    End Sub

    ''' <summary>
    ''' Any edit to either combo marks the settings as changed.
    ''' </summary>
    Private Sub cboPageNumberPosition_TextChanged(sender As Object, e As EventArgs) Handles cboPageNumberPosition.TextChanged
        SetDirty()
    End Sub

    Private Sub cboPageNumbersAlignment_TextChanged(sender As Object, e As EventArgs) Handles cboPageNumbersAlignment.TextChanged
        SetDirty()
    End Sub

End Class
