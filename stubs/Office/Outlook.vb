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
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Outlook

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
            Return m_session
        End Function
    End Class

    Public Class [NameSpace]
        Private Const MAPI_E_NOT_FOUND As Integer = &H8004010F
        Private ReadOnly m_storeFolder As String

        Friend Sub New(ByVal folder As String)
            m_storeFolder = folder
        End Sub

        ''' <summary>The stores: each one is the top folder of its folder tree (none while the store folder is missing).</summary>
        Public ReadOnly Property Folders As Folders
            Get
                Dim dirs As String() = If(Directory.Exists(m_storeFolder), SortedDirectories(m_storeFolder), New String() {})
                Return New Folders(dirs.Select(Function(d) New MAPIFolder(d, Nothing)))
            End Get
        End Property

        Public ReadOnly Property Categories As OutlookCollection(Of NamedItem)
            Get
                Dim listFile As String = Path.Combine(m_storeFolder, "categories.txt")
                Dim names As IEnumerable(Of String) = {"Red Category", "Orange Category", "Yellow Category", "Green Category", "Blue Category", "Purple Category"}
                If File.Exists(listFile) Then names = File.ReadAllLines(listFile).Select(Function(l) l.Trim).Where(Function(l) l <> "")
                Return New OutlookCollection(Of NamedItem)(names.Select(Function(n) New NamedItem(n)))
            End Get
        End Property

        Public ReadOnly Property CurrentUser As NamedItem
            Get
                Dim ownerFile As String = Path.Combine(m_storeFolder, "owner.txt")
                Dim owner As String = If(File.Exists(ownerFile), File.ReadLines(ownerFile).FirstOrDefault & "", "").Trim
                Return New NamedItem(If(owner = "", Environment.UserName, owner))
            End Get
        End Property

        ''' <summary>
        ''' The folder with this EntryID (and StoreID, when one is given). Like Outlook, raises an
        ''' error when there is none.
        ''' </summary>
        Public Function GetFolderFromID(ByVal entryIDFolder As String, Optional ByVal entryIDStore As Object = Nothing) As MAPIFolder
            For Each store As MAPIFolder In Folders
                If entryIDStore Is Nothing OrElse store.StoreID = CStr(entryIDStore) Then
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

    ''' <summary>What the page reads of a Recipient (NameSpace.CurrentUser) and of a Category: the name.</summary>
    Public Class NamedItem
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal theName As String)
            Name = theName
        End Sub
    End Class

    ''' <summary>What Outlook's collections share: Count, Item by position from 1, For Each.</summary>
    Public Class OutlookCollection(Of T)
        Implements IEnumerable

        Protected m_list As List(Of T)

        Friend Sub New(ByVal list As IEnumerable(Of T))
            m_list = list.ToList
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return m_list(index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Public Class Folders
        Inherits OutlookCollection(Of MAPIFolder)

        Friend Sub New(ByVal list As IEnumerable(Of MAPIFolder))
            MyBase.New(list)
        End Sub
    End Class

    Public Class Items
        Inherits OutlookCollection(Of Object)

        Friend Sub New(ByVal list As IEnumerable(Of Object))
            MyBase.New(list)
        End Sub

        ''' <summary>The page sorts only by "[ReceivedTime]", ascending: the order this gives.</summary>
        Public Sub Sort(ByVal [property] As String, ByVal descending As Boolean)
            m_list = m_list.OrderBy(Function(m) CType(m, MailItem).ReceivedTime).ToList
        End Sub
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
                Return IdFile("entryid.txt")
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                If m_parent IsNot Nothing Then Return m_parent.StoreID
                Return IdFile("storeid.txt")
            End Get
        End Property

        ''' <summary>"\\Store\Inbox\Sub", as Outlook shows it.</summary>
        Public ReadOnly Property FolderPath As String
            Get
                If m_parent Is Nothing Then Return "\\" & Name
                Return m_parent.FolderPath & "\" & Name
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(Children(False).Select(Function(d) New MAPIFolder(d, Me)))
            End Get
        End Property

        ''' <summary>The mails of this folder, read anew at each call, in the order of their folder names.</summary>
        Public ReadOnly Property Items As Items
            Get
                Return New Items(Children(True).Select(Function(d) CObj(New MailItem(d, Me))))
            End Get
        End Property

        ''' <summary>The folders within: those holding a mail.txt (mails) or the others (folders).</summary>
        Private Function Children(ByVal mails As Boolean) As IEnumerable(Of String)
            Return [NameSpace].SortedDirectories(m_dir).Where(Function(d) File.Exists(Path.Combine(d, MailItem.HeaderFileName)) = mails)
        End Function

        ''' <summary>The ID kept in the file; a new one is made (and kept) when the file is missing or empty.</summary>
        Private Function IdFile(ByVal fileName As String) As String
            Dim idPath As String = Path.Combine(m_dir, fileName)
            Dim id As String = If(File.Exists(idPath), File.ReadAllText(idPath).Trim, "")
            If id = "" Then
                id = "00000000" & Guid.NewGuid.ToString("N").ToUpperInvariant
                File.WriteAllText(idPath, id & Environment.NewLine)
            End If
            Return id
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
            Dim lines As String() = File.ReadAllText(HeaderFile).Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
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

        Public ReadOnly Property Attachments As OutlookCollection(Of Attachment)
            Get
                Dim files As String() = Directory.GetFiles(m_dir).Where(Function(f) Path.GetFileName(f) <> HeaderFileName).ToArray
                Array.Sort(files, StringComparer.Ordinal)
                Return New OutlookCollection(Of Attachment)(files.Select(Function(f) New Attachment(f)))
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
            File.AppendAllText(Path.Combine(Path.GetTempPath(), "OutlookStandIn.txt"), line & Environment.NewLine)
        End Sub
    End Class

    Public Class Attachment
        Private ReadOnly m_file As String

        Friend Sub New(ByVal file As String)
            m_file = file
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return Path.GetFileName(m_file)
            End Get
        End Property

        Public Sub SaveAsFile(ByVal path As String)
            File.Copy(m_file, path, True)
        End Sub
    End Class
End Namespace
