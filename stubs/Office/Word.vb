Imports System.IO
Imports System.Text

' Stand-in for Microsoft Word's interop types (Word is a host program and is not rebuilt here).
' Documents.Open checks that the file is there and opens nothing; PrintOut writes one line that
' names the file and everything the caller set and passed, appended to WordStandIn.txt in the
' user's temp folder (Path.GetTempPath()).
Namespace Microsoft.Office.Interop.Word

    Public Enum WdAlertLevel
        wdAlertsAll = -1
        wdAlertsMessageBox = -2
        wdAlertsNone = 0
    End Enum

    Public Enum WdStoryType
        wdMainTextStory = 1
        wdFootnotesStory = 2
        wdEndnotesStory = 3
        wdCommentsStory = 4
        wdTextFrameStory = 5
        wdEvenPagesHeaderStory = 6
        wdPrimaryHeaderStory = 7
        wdEvenPagesFooterStory = 8
        wdPrimaryFooterStory = 9
        wdFirstPageHeaderStory = 10
        wdFirstPageFooterStory = 11
    End Enum

    Public Enum WdUnits
        wdCharacter = 1
        wdWord = 2
        wdSentence = 3
        wdParagraph = 4
        wdLine = 5
        wdStory = 6
        wdScreen = 7
        wdSection = 8
    End Enum

    Public Enum WdMovementType
        wdMove = 0
        wdExtend = 1
    End Enum

    Public Enum WdOrientation
        wdOrientPortrait = 0
        wdOrientLandscape = 1
    End Enum

    Public Enum WdPrintOutRange
        wdPrintAllDocument = 0
        wdPrintSelection = 1
        wdPrintCurrentPage = 2
        wdPrintFromTo = 3
        wdPrintRangeOfPages = 4
    End Enum

    Public Enum WdBreakType
        wdSectionBreakNextPage = 2
        wdSectionBreakContinuous = 3
        wdLineBreak = 6
        wdPageBreak = 7
        wdColumnBreak = 8
    End Enum

    Public Enum WdSaveOptions
        wdDoNotSaveChanges = 0
        wdPromptToSaveChanges = -2
        wdSaveChanges = -1
    End Enum

    ''' <summary>Word's application object (created as New ApplicationClass).</summary>
    Public Interface Application
        Property DisplayAlerts As WdAlertLevel
        Property ActivePrinter As String
        Property Visible As Boolean
        ReadOnly Property Documents As Documents
        Sub Quit(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
    End Interface

    Public Class ApplicationClass
        Implements Application

        Private m_alerts As WdAlertLevel = WdAlertLevel.wdAlertsAll
        Private m_printer As String = ""
        Private m_visible As Boolean
        Private m_quit As Boolean
        Private ReadOnly m_documents As Documents

        Public Sub New()
            m_documents = New Documents(Me)
        End Sub

        Public Property DisplayAlerts As WdAlertLevel Implements Application.DisplayAlerts
            Get
                Return m_alerts
            End Get
            Set(ByVal value As WdAlertLevel)
                m_alerts = value
            End Set
        End Property

        Public Property ActivePrinter As String Implements Application.ActivePrinter
            Get
                Return m_printer
            End Get
            Set(ByVal value As String)
                m_printer = If(value, "")
            End Set
        End Property

        Public Property Visible As Boolean Implements Application.Visible
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        Public ReadOnly Property Documents As Documents Implements Application.Documents
            Get
                CheckRunning()
                Return m_documents
            End Get
        End Property

        Public Sub Quit(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing) Implements Application.Quit
            m_documents.CloseAll()
            m_quit = True
        End Sub

        Friend Sub CheckRunning()
            If m_quit Then Throw New InvalidOperationException("Word has quit.")
        End Sub
    End Class

    Public Class Documents
        Implements IEnumerable

        Private ReadOnly m_app As ApplicationClass
        Private ReadOnly m_docs As New List(Of Document)

        Friend Sub New(ByVal app As ApplicationClass)
            m_app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_docs.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Document
            Get
                Return m_docs(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Word's Documents.Open, arguments in Word's order. The file must exist; the arguments
        ''' are kept for the PrintOut line.
        ''' </summary>
        Public Function Open(ByRef FileName As Object,
                             Optional ByRef ConfirmConversions As Object = Nothing,
                             Optional ByRef [ReadOnly] As Object = Nothing,
                             Optional ByRef AddToRecentFiles As Object = Nothing,
                             Optional ByRef PasswordDocument As Object = Nothing,
                             Optional ByRef PasswordTemplate As Object = Nothing,
                             Optional ByRef Revert As Object = Nothing,
                             Optional ByRef WritePasswordDocument As Object = Nothing,
                             Optional ByRef WritePasswordTemplate As Object = Nothing,
                             Optional ByRef Format As Object = Nothing,
                             Optional ByRef Encoding As Object = Nothing,
                             Optional ByRef Visible As Object = Nothing,
                             Optional ByRef OpenAndRepair As Object = Nothing,
                             Optional ByRef DocumentDirection As Object = Nothing,
                             Optional ByRef NoEncodingDialog As Object = Nothing,
                             Optional ByRef XMLTransform As Object = Nothing) As Document
            m_app.CheckRunning()
            Dim name As String = If(FileName Is Nothing, "", CStr(FileName))
            Dim real As String = name
            If Not File.Exists(real) AndAlso real.IndexOf("\"c) >= 0 AndAlso File.Exists(real.Replace("\"c, "/"c)) Then
                real = real.Replace("\"c, "/"c)
            End If
            If Not File.Exists(real) Then
                Throw New FileNotFoundException("Word (stand-in) cannot find the file " & name, name)
            End If
            Dim openArgs As New List(Of String)
            AddArg(openArgs, "ConfirmConversions", ConfirmConversions)
            AddArg(openArgs, "ReadOnly", [ReadOnly])
            AddArg(openArgs, "AddToRecentFiles", AddToRecentFiles)
            AddArg(openArgs, "PasswordDocument", If(PasswordDocument Is Nothing, Nothing, CObj("***")))
            AddArg(openArgs, "Revert", Revert)
            AddArg(openArgs, "Format", Format)
            AddArg(openArgs, "Encoding", Encoding)
            AddArg(openArgs, "Visible", Visible)
            Dim doc As New Document(m_app, Me, Path.GetFullPath(real), String.Join(", ", openArgs))
            m_docs.Add(doc)
            Return doc
        End Function

        Friend Sub Remove(ByVal doc As Document)
            m_docs.Remove(doc)
        End Sub

        Friend Sub CloseAll()
            m_docs.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_docs.GetEnumerator()
        End Function

        Friend Shared Sub AddArg(ByVal list As List(Of String), ByVal name As String, ByVal value As Object)
            If value Is Nothing OrElse TypeOf value Is System.Reflection.Missing Then Return
            list.Add(name & "=" & Document.Show(value))
        End Sub
    End Class

    Public Class Document
        Private ReadOnly m_app As ApplicationClass
        Private ReadOnly m_owner As Documents
        Private ReadOnly m_fullName As String
        Private ReadOnly m_openArgs As String
        Private ReadOnly m_window As Window
        Private ReadOnly m_pageSetup As New PageSetup()
        Private m_closed As Boolean

        Friend Sub New(ByVal app As ApplicationClass, ByVal owner As Documents, ByVal fullName As String, ByVal openArgs As String)
            m_app = app
            m_owner = owner
            m_fullName = fullName
            m_openArgs = openArgs
            m_window = New Window(Me)
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return m_fullName
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(m_fullName)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                CheckOpen()
                Return m_window
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                CheckOpen()
                Return m_pageSetup
            End Get
        End Property

        ''' <summary>
        ''' Word's PrintOut, arguments in Word's order. Writes one line naming the file, the active
        ''' printer, the page setup and every argument given, to WordStandIn.txt in the temp folder.
        ''' </summary>
        Public Sub PrintOut(Optional ByRef Background As Object = Nothing,
                            Optional ByRef Append As Object = Nothing,
                            Optional ByRef Range As Object = Nothing,
                            Optional ByRef OutputFileName As Object = Nothing,
                            Optional ByRef From As Object = Nothing,
                            Optional ByRef [To] As Object = Nothing,
                            Optional ByRef Item As Object = Nothing,
                            Optional ByRef Copies As Object = Nothing,
                            Optional ByRef Pages As Object = Nothing,
                            Optional ByRef PageType As Object = Nothing,
                            Optional ByRef PrintToFile As Object = Nothing,
                            Optional ByRef Collate As Object = Nothing,
                            Optional ByRef ActivePrinterMacGX As Object = Nothing,
                            Optional ByRef ManualDuplexPrint As Object = Nothing,
                            Optional ByRef PrintZoomColumn As Object = Nothing,
                            Optional ByRef PrintZoomRow As Object = Nothing,
                            Optional ByRef PrintZoomPaperWidth As Object = Nothing,
                            Optional ByRef PrintZoomPaperHeight As Object = Nothing)
            CheckOpen()
            Dim parts As New List(Of String)
            parts.Add("File=" & m_fullName)
            parts.Add("Printer=" & m_app.ActivePrinter)
            parts.Add("TopMargin=" & Show(m_pageSetup.TopMargin))
            parts.Add("BottomMargin=" & Show(m_pageSetup.BottomMargin))
            parts.Add("LeftMargin=" & Show(m_pageSetup.LeftMargin))
            parts.Add("RightMargin=" & Show(m_pageSetup.RightMargin))
            parts.Add("Orientation=" & m_pageSetup.Orientation.ToString())
            parts.Add("Range=" & ShowEnum(Of WdPrintOutRange)(Range, "wdPrintAllDocument"))
            parts.Add("Copies=" & ShowOr(Copies, "1"))
            parts.Add("Pages=" & ShowOr(Pages, ""))
            parts.Add("Collate=" & ShowOr(Collate, "True"))
            parts.Add("Background=" & ShowOr(Background, "True"))
            Dim extra As New List(Of String)
            Documents.AddArg(extra, "Append", Append)
            Documents.AddArg(extra, "OutputFileName", OutputFileName)
            Documents.AddArg(extra, "From", From)
            Documents.AddArg(extra, "To", [To])
            Documents.AddArg(extra, "Item", Item)
            Documents.AddArg(extra, "PageType", PageType)
            Documents.AddArg(extra, "PrintToFile", PrintToFile)
            Documents.AddArg(extra, "ActivePrinterMacGX", ActivePrinterMacGX)
            Documents.AddArg(extra, "ManualDuplexPrint", ManualDuplexPrint)
            Documents.AddArg(extra, "PrintZoomColumn", PrintZoomColumn)
            Documents.AddArg(extra, "PrintZoomRow", PrintZoomRow)
            Documents.AddArg(extra, "PrintZoomPaperWidth", PrintZoomPaperWidth)
            Documents.AddArg(extra, "PrintZoomPaperHeight", PrintZoomPaperHeight)
            parts.AddRange(extra)
            If m_window.Selection.Breaks > 0 Then parts.Add("BreaksInserted=" & m_window.Selection.Breaks)
            If m_openArgs <> "" Then parts.Add("Opened(" & m_openArgs & ")")
            Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) &
                " PrintOut " & String.Join("; ", parts)
            line = line.Replace(vbCr, " ").Replace(vbLf, " ")
            SyncLock GetType(Document)
                File.AppendAllText(LogFile, line & Environment.NewLine, New UTF8Encoding(False))
            End SyncLock
        End Sub

        Public Sub Close(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
            CheckOpen()
            m_closed = True
            m_owner.Remove(Me)
        End Sub

        ''' <summary>The file PrintOut writes its lines to: WordStandIn.txt in Path.GetTempPath().</summary>
        Public Shared ReadOnly Property LogFile As String
            Get
                Return Path.Combine(Path.GetTempPath(), "WordStandIn.txt")
            End Get
        End Property

        Private Sub CheckOpen()
            If m_closed Then Throw New InvalidOperationException("The document is closed.")
        End Sub

        Friend Shared Function Show(ByVal value As Object) As String
            If value Is Nothing Then Return ""
            If TypeOf value Is Single OrElse TypeOf value Is Double OrElse TypeOf value Is Decimal Then
                Return Convert.ToDouble(value).ToString(Globalization.CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ShowOr(ByVal value As Object, ByVal dflt As String) As String
            If value Is Nothing OrElse TypeOf value Is System.Reflection.Missing Then Return dflt
            Return Show(value)
        End Function

        Private Shared Function ShowEnum(Of T As Structure)(ByVal value As Object, ByVal dflt As String) As String
            If value Is Nothing OrElse TypeOf value Is System.Reflection.Missing Then Return dflt
            Try
                Return [Enum].ToObject(GetType(T), value).ToString()
            Catch
                Return Show(value)
            End Try
        End Function
    End Class

    Public Class Window
        Private ReadOnly m_doc As Document
        Private ReadOnly m_selection As New Selection()

        Friend Sub New(ByVal doc As Document)
            m_doc = doc
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return m_doc
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return m_selection
            End Get
        End Property
    End Class

    Public Class Selection
        Private m_breaks As Integer

        ''' <summary>Moves to the start; nothing to move in the stand-in.</summary>
        Public Function HomeKey(Optional ByRef Unit As Object = Nothing, Optional ByRef Extend As Object = Nothing) As Integer
            Return 0
        End Function

        ''' <summary>Counts the breaks inserted (shown on the PrintOut line).</summary>
        Public Sub InsertBreak(Optional ByRef Type As Object = Nothing)
            m_breaks += 1
        End Sub

        Friend ReadOnly Property Breaks As Integer
            Get
                Return m_breaks
            End Get
        End Property
    End Class

    ''' <summary>Page setup; margins in points as Word keeps them.</summary>
    Public Class PageSetup
        Private m_top As Single = 72
        Private m_bottom As Single = 72
        Private m_left As Single = 90
        Private m_right As Single = 90
        Private m_orientation As WdOrientation = WdOrientation.wdOrientPortrait

        Public Property TopMargin As Single
            Get
                Return m_top
            End Get
            Set(ByVal value As Single)
                m_top = value
            End Set
        End Property

        Public Property BottomMargin As Single
            Get
                Return m_bottom
            End Get
            Set(ByVal value As Single)
                m_bottom = value
            End Set
        End Property

        Public Property LeftMargin As Single
            Get
                Return m_left
            End Get
            Set(ByVal value As Single)
                m_left = value
            End Set
        End Property

        Public Property RightMargin As Single
            Get
                Return m_right
            End Get
            Set(ByVal value As Single)
                m_right = value
            End Set
        End Property

        Public Property Orientation As WdOrientation
            Get
                Return m_orientation
            End Get
            Set(ByVal value As WdOrientation)
                m_orientation = value
            End Set
        End Property
    End Class

End Namespace
