Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>The pages chosen for printing: every page, the odd ones or the even ones.</summary>
Public Enum UserPrintChoice
    All = 0
    Odd = 1
    Even = 2
End Enum

''' <summary>
''' Settings, folders, messages and strings shared by the maker's programs. Paths keep the
''' programs' backslash convention (MONO_IOMAP=all maps them under Mono).
''' </summary>
Public Class CYSUtil

    ''' <summary>The current profile, which every program uses as its settings title.</summary>
    Public Shared Function YSUtil_GetAppTitle() As String
        Return GetSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", "")
    End Function

    ''' <summary>
    ''' The folder of the settings files and the log: the profile's AppDataFolder setting, else
    ''' "Elneto Software" under My Documents. It ends with "\" unless removeTrailingSeparator.
    ''' </summary>
    Public Shared Function YSUtil_GetAppDataFolder(ByVal removeTrailingSeparator As Boolean) As String
        Dim sAppDataFolder As String = GetSetting(YSUtil_GetAppTitle(), "ElnetoSoftware", "AppDataFolder", "")
        If sAppDataFolder = "" Then
            sAppDataFolder = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Elneto Software\"
        End If
        Return TrimSeparator(sAppDataFolder, removeTrailingSeparator)
    End Function

    ''' <summary>The user's temporary folder, ending with a separator unless removeTrailingSeparator.</summary>
    Public Shared Function YSUtil_GetUserTempFolder(ByVal removeTrailingSeparator As Boolean) As String
        Return TrimSeparator(Path.GetTempPath(), removeTrailingSeparator)
    End Function

    ''' <summary>The folder the programs save their working files in, made if it is missing.</summary>
    Public Shared Function YSUtil_GetTempFolderPath() As String
        Dim folder As String = YSUtil_GetUserTempFolder(False) & "Elneto Software\"
        YSUtil_MakeFullPath(folder)
        Return folder
    End Function

    Private Shared Function TrimSeparator(ByVal folder As String, ByVal removeTrailingSeparator As Boolean) As String
        If removeTrailingSeparator Then Return folder.TrimEnd("\"c, "/"c)
        Return YSUtil_FixPath(folder)
    End Function

    ''' <summary>The path with one trailing separator.</summary>
    Public Shared Function YSUtil_FixPath(ByVal thePath As String) As String
        If thePath.EndsWith("\") Or thePath.EndsWith("/") Then Return thePath
        Return thePath & "\"
    End Function

    ''' <summary>Makes the folder and every folder above it.</summary>
    Public Shared Sub YSUtil_MakeFullPath(ByVal thePath As String)
        Directory.CreateDirectory(thePath)
    End Sub

    ''' <summary>The name with each character that Windows refuses in a file name replaced by "_".</summary>
    Public Shared Function YSUtil_MakeValidFileName(ByVal theName As String) As String
        Dim invalid As String = "\/:*?""<>|" & New String(Path.GetInvalidFileNameChars())
        Dim result As New StringBuilder(theName)
        For i As Integer = 0 To result.Length - 1
            If invalid.IndexOf(result(i)) >= 0 Then result(i) = "_"c
        Next
        Return result.ToString
    End Function

    ''' <summary>Logs the message as an error; no dialog is shown.</summary>
    Public Shared Sub YSUtil_MsgBox(ByVal msg As String, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "")
        Dim myLog As New CLog
        myLog.SaveMessage("ElnetoShared", title, msg, True)
    End Sub

    ''' <summary>
    ''' Fills theStrings with the section's entries of English.xml, the strings file beside this
    ''' library: &lt;Section name="..."&gt;&lt;String key="..."&gt;text&lt;/String&gt;.
    ''' </summary>
    Public Shared Sub YSUtil_LoadLanguageStrings(ByRef theStrings As Dictionary(Of String, String), ByVal section As String)
        theStrings = New Dictionary(Of String, String)
        Dim stringsFile As String = Path.Combine(Path.GetDirectoryName(GetType(CYSUtil).Assembly.Location), "English.xml")
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(stringsFile)
        For Each entry As XmlElement In doc.SelectNodes("/LanguageStrings/Section[@name='" & section & "']/String")
            theStrings(entry.GetAttribute("key")) = entry.InnerText
        Next
    End Sub

    ''' <summary>The entry for the key, or "" when there is none.</summary>
    Public Shared Function YSUtil_GetHelpForControl(ByVal theStrings As Dictionary(Of String, String), ByVal key As String) As String
        Dim text As String = ""
        If theStrings IsNot Nothing AndAlso theStrings.TryGetValue(key, text) Then Return text
        Return ""
    End Function

    ''' <summary>Gives the window and its controls the programs' common font.</summary>
    Public Shared Sub YSUtil_SetTheme(ByVal theControl As Control)
        theControl.Font = SystemFonts.DefaultFont
    End Sub

    ''' <summary>A folder dialog; returns the chosen folder, or "" when cancelled.</summary>
    Public Shared Function YSUtil_ChooseFolder_Display(ByVal hWnd As Integer, ByVal title As String, ByVal newFolderButton As Boolean, ByVal startFolder As String) As String
        Using dialog As New FolderBrowserDialog
            dialog.Description = title
            dialog.ShowNewFolderButton = newFolderButton
            dialog.SelectedPath = startFolder
            If dialog.ShowDialog() = DialogResult.OK Then Return dialog.SelectedPath
        End Using
        Return ""
    End Function

    ''' <summary>The encoding the file's byte order mark names; UTF-8 when it has none.</summary>
    Public Shared Function YSUtil_GetFileEncoding(ByVal fileName As String) As Encoding
        Dim bom(3) As Byte
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            fs.Read(bom, 0, 4)
        End Using
        If bom(0) = &HEF And bom(1) = &HBB And bom(2) = &HBF Then Return New UTF8Encoding(True)
        If bom(0) = &HFF And bom(1) = &HFE Then Return Encoding.Unicode
        If bom(0) = &HFE And bom(1) = &HFF Then Return Encoding.BigEndianUnicode
        Return New UTF8Encoding(False)
    End Function
End Class
