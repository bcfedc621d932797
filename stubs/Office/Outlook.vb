' Stand-in for Microsoft Outlook (a host program, not rebuilt): only the members the project calls.
'
' THE MAIL STORE ON DISK
' Outlook's mail is read from a folder: the one named by the environment variable OUTLOOK_STORE,
' else "Outlook Stand-in" in My Documents (on Linux under Mono: ~/Outlook Stand-in). When that
' default folder does not exist, it is made with one empty store, "Personal Folders\Inbox".
'
'   <store folder>\
'     categories.txt          optional: the Outlook categories, one name a line
'                             (missing: Red Category, Orange Category, ... Purple Category)
'     owner.txt               optional: the mailbox owner's name on its first line
'                             (NameSpace.CurrentUser.Name; missing: the user's login name)
'     Personal Folders\       a folder per store; its name is the store's name
'       storeid.txt           the store's StoreID   } made on first sight; edit or delete one to
'       entryid.txt           the folder's EntryID  } give the folder new IDs (Outlook sometimes does)
'       Inbox\                a folder per Outlook folder, nested as in Outlook
'         entryid.txt
'         Reports\            \\Personal Folders\Inbox\Reports as Outlook shows it (FolderPath)
'         2026-12-01 first\   a mail: any folder holding a mail.txt (its name only orders the mails)
'           mail.txt          the header lines, a blank line, then the body:
'                               Subject: Monthly report
'                               From: Alice Smith                (SenderName)
'                               SenderEmailAddress: alice@example.com
'                               To: bob@example.com
'                               ReceivedTime: 2026-12-01 09:30    (yyyy-MM-dd HH:mm[:ss])
'                               Categories: Red Category         (", " between several)
'                               UnRead: True
'                               <blank line>
'                               The body, as many lines as wanted.
'           report.pdf        each other file in the mail's folder is an attachment
'
' Every header line may be left out (UnRead then reads True, ReceivedTime the time mail.txt was
' last written). MailItem.Save writes Categories and UnRead back into mail.txt.
'
' WHAT PRINTING DOES
' MailItem.PrintOut prints nothing: it adds one line to OutlookStandIn.txt in the temp folder
' (Path.GetTempPath(), /tmp/OutlookStandIn.txt on Linux):
'   <time> TAB PrintOut TAB <folder path> TAB <subject> TAB <sender address>
' MailItem.SaveAs writes the mail as HTML (olHTML, olMHTML), plain text (olTXT), or else in the
' mail.txt format.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlSaveAsType
        olTXT = 0
        olRTF = 1
        olTemplate = 2
        olMSG = 3
        olDoc = 4
        olHTML = 5
        olVCard = 6
        olVCal = 7
        olICal = 8
        olMSGUnicode = 9
        olMHTML = 10
    End Enum

    Public Enum OlDefaultFolders
        olFolderInbox = 6
    End Enum

    ''' <summary>Outlook itself: its mail store is the folder described at the top of this file.</summary>
    Public Class Application
        Private ReadOnly m_session As [NameSpace]

        Public Sub New()
            Dim storeFolder As String = Environment.GetEnvironmentVariable("OUTLOOK_STORE")
            If String.IsNullOrEmpty(storeFolder) Then
                storeFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Outlook Stand-in")
                If Not Directory.Exists(storeFolder) Then
                    Directory.CreateDirectory(Path.Combine(storeFolder, "Personal Folders", "Inbox"))
                End If
            End If
            m_session = New [NameSpace](storeFolder)
        End Sub

        ''' <summary>The only namespace Outlook has: "MAPI".</summary>
        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            If Not String.Equals(type, "MAPI", StringComparison.OrdinalIgnoreCase) Then
                Throw New COMException("The namespace " & type & " is not supported.")
            End If
            Return m_session
        End Function

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return m_session
            End Get
        End Property
    End Class

    Public Class [NameSpace]
        Private Const MAPI_E_NOT_FOUND As Integer = &H8004010F

        ''' <summary>The folder that holds the stores (OUTLOOK_STORE).</summary>
        Public ReadOnly Property StoreFolder As String

        Friend Sub New(ByVal folder As String)
            StoreFolder = folder
        End Sub

        ''' <summary>The stores: each one is the top folder of its folder tree.</summary>
        Public ReadOnly Property Folders As Folders
            Get
                Dim stores As New List(Of MAPIFolder)
                If Directory.Exists(StoreFolder) Then
                    For Each dir As String In SortedDirectories(StoreFolder)
                        stores.Add(New MAPIFolder(dir, Nothing))
                    Next
                End If
                Return New Folders(stores)
            End Get
        End Property

        Public ReadOnly Property Categories As Categories
            Get
                Dim names As New List(Of String)
                Dim listFile As String = Path.Combine(StoreFolder, "categories.txt")
                If File.Exists(listFile) Then
                    For Each line As String In File.ReadAllLines(listFile)
                        If line.Trim <> "" Then names.Add(line.Trim)
                    Next
                Else
                    names.AddRange({"Red Category", "Orange Category", "Yellow Category", "Green Category", "Blue Category", "Purple Category"})
                End If
                Return New Categories(names)
            End Get
        End Property

        Public ReadOnly Property CurrentUser As Recipient
            Get
                Dim ownerFile As String = Path.Combine(StoreFolder, "owner.txt")
                Dim owner As String = Environment.UserName
                If File.Exists(ownerFile) Then
                    Dim lines As String() = File.ReadAllLines(ownerFile)
                    If lines.Length > 0 AndAlso lines(0).Trim <> "" Then owner = lines(0).Trim
                End If
                Return New Recipient(owner)
            End Get
        End Property

        ''' <summary>
        ''' The folder with this EntryID (and StoreID, when one is given). Like Outlook, raises an
        ''' error when there is none.
        ''' </summary>
        Public Function GetFolderFromID(ByVal entryIDFolder As String, Optional ByVal entryIDStore As Object = Nothing) As MAPIFolder
            Dim storeId As String = If(entryIDStore Is Nothing, "", CStr(entryIDStore))
            For Each store As MAPIFolder In Folders
                If storeId = "" OrElse store.StoreID = storeId Then
                    Dim found As MAPIFolder = FindById(store, entryIDFolder)
                    If found IsNot Nothing Then Return found
                End If
            Next
            Throw New COMException("The operation failed. An object could not be found.", MAPI_E_NOT_FOUND)
        End Function

        Private Function FindById(ByVal folder As MAPIFolder, ByVal entryId As String) As MAPIFolder
            If folder.EntryID = entryId Then Return folder
            For Each child As MAPIFolder In folder.Folders
                Dim found As MAPIFolder = FindById(child, entryId)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Friend Shared Function SortedDirectories(ByVal folder As String) As String()
            Dim dirs As String() = Directory.GetDirectories(folder)
            Array.Sort(dirs, StringComparer.Ordinal)
            Return dirs
        End Function
    End Class

    Public Class Recipient
        Public ReadOnly Property Name As String
        Public ReadOnly Property Address As String

        Friend Sub New(ByVal theName As String)
            Name = theName
            Address = theName
        End Sub
    End Class

    Public Class Category
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal theName As String)
            Name = theName
        End Sub
    End Class

    Public Class Categories
        Implements IEnumerable

        Private ReadOnly m_list As New List(Of Category)

        Friend Sub New(ByVal names As IEnumerable(Of String))
            For Each n As String In names
                m_list.Add(New Category(n))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        ''' <summary>By position from 1, or by name.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Category
            Get
                If TypeOf index Is String Then Return m_list.First(Function(c) c.Name = CStr(index))
                Return m_list(CInt(index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    ''' <summary>An Outlook folder: a folder on disk that holds no mail.txt.</summary>
    Public Class MAPIFolder
        Private ReadOnly m_dir As String
        Private ReadOnly m_parent As MAPIFolder

        Friend Sub New(ByVal dir As String, ByVal parent As MAPIFolder)
            m_dir = dir
            m_parent = parent
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(m_dir)
            End Get
        End Property

        Public ReadOnly Property EntryID As String
            Get
                Return IdFile(m_dir, "entryid.txt")
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                If m_parent IsNot Nothing Then Return m_parent.StoreID
                Return IdFile(m_dir, "storeid.txt")
            End Get
        End Property

        ''' <summary>"\\Store\Inbox\Sub", as Outlook shows it.</summary>
        Public ReadOnly Property FolderPath As String
            Get
                If m_parent Is Nothing Then Return "\\" & Name
                Return m_parent.FolderPath & "\" & Name
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return m_parent
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Dim list As New List(Of MAPIFolder)
                For Each dir As String In [NameSpace].SortedDirectories(m_dir)
                    If Not File.Exists(Path.Combine(dir, MailItem.HeaderFileName)) Then list.Add(New MAPIFolder(dir, Me))
                Next
                Return New Folders(list)
            End Get
        End Property

        ''' <summary>The mails of this folder, read anew at each call, in the order of their folder names.</summary>
        Public ReadOnly Property Items As Items
            Get
                Dim list As New List(Of Object)
                For Each dir As String In [NameSpace].SortedDirectories(m_dir)
                    If File.Exists(Path.Combine(dir, MailItem.HeaderFileName)) Then list.Add(New MailItem(dir, Me))
                Next
                Return New Items(list)
            End Get
        End Property

        ''' <summary>The ID kept in the file; a new one is made (and kept) when the file is missing or empty.</summary>
        Private Shared Function IdFile(ByVal dir As String, ByVal fileName As String) As String
            Dim idPath As String = Path.Combine(dir, fileName)
            If File.Exists(idPath) Then
                Dim id As String = File.ReadAllText(idPath).Trim
                If id <> "" Then Return id
            End If
            Dim newId As String = "00000000" & Guid.NewGuid.ToString("N").ToUpperInvariant
            File.WriteAllText(idPath, newId & Environment.NewLine)
            Return newId
        End Function
    End Class

    Public Class Folders
        Implements IEnumerable

        Private ReadOnly m_list As List(Of MAPIFolder)

        Friend Sub New(ByVal list As List(Of MAPIFolder))
            m_list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        ''' <summary>By position from 1, or by name (an error when there is no such folder, as in Outlook).</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As MAPIFolder
            Get
                If TypeOf index Is String Then
                    Dim found As MAPIFolder = m_list.FirstOrDefault(Function(f) String.Equals(f.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New COMException("The attempted operation failed. An object could not be found.")
                    Return found
                End If
                Return m_list(CInt(index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Public Class Items
        Implements IEnumerable

        Private m_list As List(Of Object)

        Friend Sub New(ByVal list As List(Of Object))
            m_list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        ''' <summary>By position from 1, in the order of the last Sort.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Object
            Get
                Return m_list(CInt(index) - 1)
            End Get
        End Property

        ''' <summary>Sorts this collection by "[ReceivedTime]" or "[Subject]".</summary>
        Public Sub Sort(ByVal [property] As String, Optional ByVal descending As Object = False)
            Dim key As Func(Of Object, Object)
            Select Case [property].Trim("["c, "]"c).ToLowerInvariant
                Case "receivedtime"
                    key = Function(m) CType(m, MailItem).ReceivedTime
                Case "subject"
                    key = Function(m) CType(m, MailItem).Subject
                Case Else
                    Throw New COMException("The property """ & [property] & """ cannot be used to sort.")
            End Select
            If CBool(descending) Then
                m_list = m_list.OrderByDescending(key).ToList
            Else
                m_list = m_list.OrderBy(key).ToList
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A mail: a folder holding mail.txt (header lines, blank line, body) and its attachments.</summary>
    Public Class MailItem
        Friend Const HeaderFileName As String = "mail.txt"

        Private ReadOnly m_dir As String
        Private ReadOnly m_folder As MAPIFolder
        ' The header lines as read, in their order, so that Save keeps what it does not change.
        Private ReadOnly m_header As New List(Of KeyValuePair(Of String, String))
        Private ReadOnly m_body As String = ""

        Friend Sub New(ByVal dir As String, ByVal folder As MAPIFolder)
            m_dir = dir
            m_folder = folder
            Dim text As String = File.ReadAllText(HeaderFile).Replace(vbCrLf, vbLf)
            Dim lines As String() = text.Split(ControlChars.Lf)
            Dim i As Integer = 0
            Do While i < lines.Length AndAlso lines(i).Trim <> ""
                Dim colon As Integer = lines(i).IndexOf(":"c)
                If colon > 0 Then
                    m_header.Add(New KeyValuePair(Of String, String)(lines(i).Substring(0, colon).Trim, lines(i).Substring(colon + 1).Trim))
                End If
                i += 1
            Loop
            If i < lines.Length Then m_body = String.Join(Environment.NewLine, lines, i + 1, lines.Length - i - 1)
            ReceivedTime = File.GetLastWriteTime(HeaderFile)
            Dim received As String = HeaderValue("ReceivedTime")
            If received <> "" Then ReceivedTime = Date.Parse(received, Globalization.CultureInfo.InvariantCulture)
            Categories = HeaderValue("Categories")
            UnRead = Not String.Equals(HeaderValue("UnRead"), "False", StringComparison.OrdinalIgnoreCase)
        End Sub

        Private ReadOnly Property HeaderFile As String
            Get
                Return Path.Combine(m_dir, HeaderFileName)
            End Get
        End Property

        Private Function HeaderValue(ByVal key As String) As String
            For Each entry In m_header
                If String.Equals(entry.Key, key, StringComparison.OrdinalIgnoreCase) Then Return entry.Value
            Next
            Return ""
        End Function

        Public ReadOnly Property Subject As String
            Get
                Return HeaderValue("Subject")
            End Get
        End Property

        Public ReadOnly Property SenderName As String
            Get
                Return HeaderValue("From")
            End Get
        End Property

        Public ReadOnly Property SenderEmailAddress As String
            Get
                Return HeaderValue("SenderEmailAddress")
            End Get
        End Property

        Public ReadOnly Property [To] As String
            Get
                Return HeaderValue("To")
            End Get
        End Property

        Public ReadOnly Property Body As String
            Get
                Return m_body
            End Get
        End Property

        Public ReadOnly Property ReceivedTime As Date
        Public Property Categories As String
        Public Property UnRead As Boolean

        Public ReadOnly Property Parent As Object
            Get
                Return m_folder
            End Get
        End Property

        Public ReadOnly Property Attachments As Attachments
            Get
                Dim files As String() = Directory.GetFiles(m_dir).Where(Function(f) Path.GetFileName(f) <> HeaderFileName).ToArray
                Array.Sort(files, StringComparer.Ordinal)
                Return New Attachments(files)
            End Get
        End Property

        ''' <summary>Writes Categories and UnRead back into mail.txt.</summary>
        Public Sub Save()
            Dim written As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim text As New StringBuilder
            For Each entry In m_header
                Dim value As String = entry.Value
                If String.Equals(entry.Key, "Categories", StringComparison.OrdinalIgnoreCase) Then value = Categories
                If String.Equals(entry.Key, "UnRead", StringComparison.OrdinalIgnoreCase) Then value = CStr(UnRead)
                text.Append(entry.Key & ": " & value & Environment.NewLine)
                written.Add(entry.Key)
            Next
            If Not written.Contains("Categories") Then text.Append("Categories: " & Categories & Environment.NewLine)
            If Not written.Contains("UnRead") Then text.Append("UnRead: " & CStr(UnRead) & Environment.NewLine)
            text.Append(Environment.NewLine & m_body)
            File.WriteAllText(HeaderFile, text.ToString)
        End Sub

        ''' <summary>Adds one line naming the mail to OutlookStandIn.txt in the temp folder.</summary>
        Public Sub PrintOut()
            Dim line As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & "PrintOut" & vbTab & m_folder.FolderPath &
                vbTab & Subject & vbTab & SenderEmailAddress
            SyncLock GetType(MailItem)
                File.AppendAllText(Path.Combine(Path.GetTempPath(), "OutlookStandIn.txt"), line & Environment.NewLine)
            End SyncLock
        End Sub

        ''' <summary>Writes the mail to the file: HTML, plain text, or else the mail.txt format.</summary>
        Public Sub SaveAs(ByVal path As String, Optional ByVal type As Object = Nothing)
            Dim format As OlSaveAsType = If(type Is Nothing, OlSaveAsType.olMSG, CType(CInt(type), OlSaveAsType))
            Dim header As String() = {"From: " & SenderName & " <" & SenderEmailAddress & ">", "Sent: " & ReceivedTime.ToString("F"),
                                      "To: " & [To], "Subject: " & Subject}
            Select Case format
                Case OlSaveAsType.olHTML, OlSaveAsType.olMHTML
                    Dim html As New StringBuilder("<html><head><meta charset=""utf-8""><title>" & Net.WebUtility.HtmlEncode(Subject) & "</title></head><body>")
                    For Each line As String In header
                        html.Append("<div>" & Net.WebUtility.HtmlEncode(line) & "</div>")
                    Next
                    html.Append("<hr><pre>" & Net.WebUtility.HtmlEncode(Body) & "</pre></body></html>")
                    File.WriteAllText(path, html.ToString)
                Case OlSaveAsType.olTXT
                    File.WriteAllText(path, String.Join(Environment.NewLine, header) & Environment.NewLine & Environment.NewLine & Body)
                Case Else
                    File.Copy(HeaderFile, path, True)
            End Select
        End Sub
    End Class

    Public Class Attachments
        Implements IEnumerable

        Private ReadOnly m_list As New List(Of Attachment)

        Friend Sub New(ByVal files As String())
            For i As Integer = 0 To files.Length - 1
                m_list.Add(New Attachment(files(i), i + 1))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Attachment
            Get
                Return m_list(CInt(index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Public Class Attachment
        Private ReadOnly m_file As String

        Friend Sub New(ByVal file As String, ByVal position As Integer)
            m_file = file
            Index = position
        End Sub

        Public ReadOnly Property Index As Integer

        Public ReadOnly Property FileName As String
            Get
                Return Path.GetFileName(m_file)
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return FileName
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return CInt(New FileInfo(m_file).Length)
            End Get
        End Property

        Public Sub SaveAsFile(ByVal path As String)
            File.Copy(m_file, path, True)
        End Sub
    End Class
End Namespace
