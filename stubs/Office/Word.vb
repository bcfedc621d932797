Imports System.IO

' Stand-in for Microsoft Word's interop types (Word is a host program and is not rebuilt here).
' Documents.Open checks that the file is there and opens nothing; PrintOut appends one line that
' names the file and everything the caller set and passed (printer, margins, orientation, range,
' copies, pages, collation) to WordStandIn.txt in the user's temp folder (Path.GetTempPath()).
Namespace Microsoft.Office.Interop.Word

    ''' <summary>
    ''' Documents.Open records only its ReadOnly argument and keeps each Document in its list until
    ''' Close removes it. Selection only counts InsertBreak calls, and PrintOut writes that count on
    ''' its line instead of inserting breaks, as Word does.
    ''' </summary>
    Public Enum WdAlertLevel
        wdAlertsAll = -1
        wdAlertsNone = 0
    End Enum

    Public Enum WdStoryType
        wdTextFrameStory = 5
    End Enum

    Public Enum WdMovementType
        wdMove = 0
    End Enum

    Public Enum WdOrientation
        wdOrientPortrait = 0
        wdOrientLandscape = 1
    End Enum

    Public Enum WdPrintOutRange
        wdPrintAllDocument = 0
        wdPrintSelection = 1
        wdPrintCurrentPage = 2
        wdPrintRangeOfPages = 4
    End Enum

    ''' <summary>Word's application object, created as New ApplicationClass.</summary>
    Public Interface Application
        Property DisplayAlerts As WdAlertLevel
        Property ActivePrinter As String
        ReadOnly Property Documents As Documents
        Sub Quit(Optional ByRef SaveChanges As Object = Nothing)
    End Interface

    Public Class ApplicationClass
        Implements Application

        Public Property DisplayAlerts As WdAlertLevel Implements Application.DisplayAlerts
        ''' <summary>
        ''' Starts as an empty string in this stub, whereas Word reports the name of its current
        ''' printer.
        ''' </summary>
        Public Property ActivePrinter As String = "" Implements Application.ActivePrinter
        Public ReadOnly Property Documents As New Documents(Me) Implements Application.Documents

        ''' <summary>
        ''' Quit does nothing in this stub, so documents left open stay in Documents; Word would end
        ''' the application.
        ''' </summary>
        Public Sub Quit(Optional ByRef SaveChanges As Object = Nothing) Implements Application.Quit
        End Sub
    End Class

    Public Class Documents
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

        ''' <summary>Word's Documents.Open, arguments in Word's order; the file must exist.</summary>
        Public Function Open(ByRef FileName As Object, Optional ByRef ConfirmConversions As Object = Nothing,
                             Optional ByRef [ReadOnly] As Object = Nothing, Optional ByRef AddToRecentFiles As Object = Nothing,
                             Optional ByRef PasswordDocument As Object = Nothing, Optional ByRef PasswordTemplate As Object = Nothing,
                             Optional ByRef Revert As Object = Nothing, Optional ByRef WritePasswordDocument As Object = Nothing,
                             Optional ByRef WritePasswordTemplate As Object = Nothing, Optional ByRef Format As Object = Nothing,
                             Optional ByRef Encoding As Object = Nothing, Optional ByRef Visible As Object = Nothing) As Document
            Dim name As String = CStr(FileName).Replace("\"c, Path.DirectorySeparatorChar)
            ' A missing file gives FileNotFoundException here; Word reports a COMException
            ' instead.
            If Not File.Exists(name) Then Throw New FileNotFoundException("Word (stand-in) cannot find the file " & CStr(FileName), CStr(FileName))
            Dim doc As New Document(m_app, Me, Path.GetFullPath(name), "ReadOnly=" & CStr([ReadOnly]))
            m_docs.Add(doc)
            Return doc
        End Function

        Friend Sub Remove(ByVal doc As Document)
            m_docs.Remove(doc)
        End Sub
    End Class

    Public Class Document
        Private ReadOnly m_app As ApplicationClass
        Private ReadOnly m_owner As Documents
        Private ReadOnly m_fullName As String
        Private ReadOnly m_openedAs As String

        Friend Sub New(ByVal app As ApplicationClass, ByVal owner As Documents, ByVal fullName As String, ByVal openedAs As String)
            m_app = app
            m_owner = owner
            m_fullName = fullName
            m_openedAs = openedAs
        End Sub

        Public ReadOnly Property ActiveWindow As New Window
        Public ReadOnly Property PageSetup As New PageSetup

        ''' <summary>
        ''' Word's PrintOut, arguments in Word's order: appends one line naming the file, the active
        ''' printer, the page setup and the range, copies, pages and collation to WordStandIn.txt.
        ''' </summary>
        Public Sub PrintOut(Optional ByRef Background As Object = Nothing, Optional ByRef Append As Object = Nothing,
                            Optional ByRef Range As Object = Nothing, Optional ByRef OutputFileName As Object = Nothing,
                            Optional ByRef From As Object = Nothing, Optional ByRef [To] As Object = Nothing,
                            Optional ByRef Item As Object = Nothing, Optional ByRef Copies As Object = Nothing,
                            Optional ByRef Pages As Object = Nothing, Optional ByRef PageType As Object = Nothing,
                            Optional ByRef PrintToFile As Object = Nothing, Optional ByRef Collate As Object = Nothing)
            Dim line As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & " PrintOut File=" & m_fullName &
                "; Printer=" & m_app.ActivePrinter &
                "; TopMargin=" & PageSetup.TopMargin & "; BottomMargin=" & PageSetup.BottomMargin &
                "; LeftMargin=" & PageSetup.LeftMargin & "; RightMargin=" & PageSetup.RightMargin &
                "; Orientation=" & PageSetup.Orientation.ToString &
                "; Range=" & CType(If(Range, WdPrintOutRange.wdPrintAllDocument), WdPrintOutRange).ToString &
                "; Copies=" & If(Copies, 1).ToString & "; Pages=" & If(Pages, "").ToString &
                "; Collate=" & If(Collate, True).ToString & "; Background=" & If(Background, True).ToString &
                "; BreaksInserted=" & ActiveWindow.Selection.Breaks & "; Opened(" & m_openedAs & ")"
            SyncLock GetType(Document)
                File.AppendAllText(Path.Combine(Path.GetTempPath(), "WordStandIn.txt"), line & Environment.NewLine)
            End SyncLock
        End Sub

        ''' <summary>
        ''' SaveChanges is ignored and nothing is saved in this stub.
        ''' </summary>
        Public Sub Close(Optional ByRef SaveChanges As Object = Nothing)
            m_owner.Remove(Me)
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property Selection As New Selection
    End Class

    Public Class Selection
        Friend Breaks As Integer

        ''' <summary>Moves to the start; there is nothing to move in the stand-in.</summary>
        Public Sub HomeKey(Optional ByRef Unit As Object = Nothing, Optional ByRef Extend As Object = Nothing)
        End Sub

        ''' <summary>Counts the breaks inserted (shown on the PrintOut line).</summary>
        Public Sub InsertBreak(Optional ByRef Type As Object = Nothing)
            Breaks += 1
        End Sub
    End Class

    Public Class PageSetup
        Public Property TopMargin As Single
        Public Property BottomMargin As Single
        Public Property LeftMargin As Single
        Public Property RightMargin As Single
        Public Property Orientation As WdOrientation
    End Class
End Namespace
