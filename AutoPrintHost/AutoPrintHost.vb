Imports ElnetoInterfaceEngine

''' <summary>
''' Does what the add-in's host does with the property page: creates UC1 by its ProgId, hands it
''' a host object, shows it, and calls Apply from a button.
''' </summary>
Public Module AutoPrintHost

    ''' <summary>The host object the page calls back: Outlook, and hot help shown in a label.</summary>
    Public Class Host
        Public ReadOnly Property OutlookApplication As New Microsoft.Office.Interop.Outlook.Application
        Public ReadOnly Property HelpLabel As New Label With {.Dock = DockStyle.Fill}

        Public Sub SetHotHelp(ByRef theHelpText As String, ByRef theErrorState As String)
            HelpLabel.Text = theHelpText
        End Sub
    End Class

    Public Sub Main()
        Application.EnableVisualStyles()
        ' The page reads its settings under the current profile, which the host sets up.
        If GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "") = "" Then SaveSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "Default")
        Dim theHost As New Host
        Dim thePage As IModulePropAPI = CreateObject("UC1_NET.UC1")
        thePage.SetHost(theHost)

        Dim theWindow As New Form With {.Text = "Auto Print"}
        Dim theBar As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
        Dim cmdApply As New Button With {.Text = "Apply", .Dock = DockStyle.Right}
        AddHandler cmdApply.Click, Sub() thePage.Apply()
        theBar.Controls.Add(theHost.HelpLabel)
        theBar.Controls.Add(cmdApply)
        Dim thePageControl As Control = thePage
        thePageControl.Dock = DockStyle.Fill
        theWindow.ClientSize = New Size(thePageControl.Width, thePageControl.Height + theBar.Height)
        theWindow.Controls.Add(thePageControl)
        theWindow.Controls.Add(theBar)
        Application.Run(theWindow)
    End Sub

End Module
