Imports System.Drawing

''' <summary>PrintHelperEx started on a request file, as its users start it (JOBS P10 and the start).</summary>
Public Class RequestTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so the test profile is made current before every
    ''' test.
    ''' </summary>
    Public Sub New()
        UseProfile()
    End Sub

    <Fact>
    Public Sub ARequestThatEndsWellIsLoggedAndDeleted()
        Dim folder As String = NewWorkDir()
        ' The file name carries the work folder's random suffix, so each run prints a uniquely
        ' named PDF.
        Dim pdf As String = Path.Combine(folder, "start_" & Path.GetFileName(folder) & ".pdf")
        MakePdf(pdf, New Size(612, 792))
        Dim request As String = WriteRequest(folder, pdf, "Basic")
        ' An exit code of 0 marks a request that ended well.
        Assert.Equal(0, RunPrintHelper(request))
        Assert.False(File.Exists(request))
        Assert.Contains("Loading request at " & request, LogText())
        Assert.Contains("Deleted file " & request, LogText())
    End Sub

    <Fact>
    Public Sub ARequestMissingAnElementIsReportedAndKept()
        Dim folder As String = NewWorkDir()
        Dim request As String = Path.Combine(folder, "request.xml")
        ' Only Section and FriendlyName are present; PrintStyle, PDF_DPI, Password and FileToPrint
        ' are left out.
        File.WriteAllText(request, "<PrintRequest><Section>AutoPrint</Section><FriendlyName>Test</FriendlyName></PrintRequest>")
        RunPrintHelper(request)
        ' A failed request stays on disk, unlike the deleted one in the first test.
        Assert.True(File.Exists(request))
        Assert.Contains("Error occurred at line 12.", LogText())
    End Sub

    <Fact>
    Public Sub ARequestFileThatIsMissingIsReported()
        Dim request As String = Path.Combine(NewWorkDir(), "missing.xml")
        ' The failure is checked only through the log; the exit code is ignored.
        RunPrintHelper(request)
        Assert.Contains("Error occurred at line 6.", LogText())
    End Sub

    <Fact>
    Public Sub PrinterRequestXmlIsKept()
        Dim folder As String = NewWorkDir()
        Dim pdf As String = Path.Combine(folder, "keep_" & Path.GetFileName(folder) & ".pdf")
        MakePdf(pdf, New Size(612, 792))
        ' The request is otherwise like the first test's, yet this name must keep the file.
        Dim request As String = WriteRequest(folder, pdf, "Basic", requestName:="PrinterRequest.xml")
        RunPrintHelper(request)
        Assert.True(File.Exists(request))
    End Sub
End Class
