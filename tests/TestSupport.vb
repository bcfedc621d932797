Imports System.Drawing
Imports System.Text

' The tests share one profile, the log, the settings files and the printer: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the profile they run under, request files, running PrintHelperEx as its
''' users do, and reading what the printer (the CUPS PDF queue) and the log received.
''' </summary>
Public Module TestSupport
    Public Const Profile As String = "TestProfile"

    Public ReadOnly Property BinDir As String
        Get
            Return Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)
        End Get
    End Property

    ''' <summary>Makes the test profile the current one, as both parts read it.</summary>
    Public Sub UseProfile()
        SaveSetting("ElnetoSoftware", "ElnetoSoftware", "CurrentProfile", Profile)
    End Sub

    Public Sub SetSetting(ByVal section As String, ByVal key As String, ByVal value As String)
        SaveSetting(Profile, section, key, value)
    End Sub

    Public Function NewWorkDir() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "eltest-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A request with the elements PrintHelper.Main reads.</summary>
    Public Function WriteRequest(ByVal folder As String, ByVal fileToPrint As String, ByVal printStyle As String,
                                 Optional ByVal section As String = "AutoPrint", Optional ByVal dpi As String = "200",
                                 Optional ByVal password As String = "", Optional ByVal extraXml As String = "",
                                 Optional ByVal requestName As String = "request.xml") As String
        Dim request As String = Path.Combine(folder, requestName)
        Dim xml As New XElement("PrintRequest",
            New XElement("Section", section), New XElement("FriendlyName", "Test"),
            New XElement("PrintStyle", printStyle), New XElement("PDF_DPI", dpi),
            New XElement("Password", password), New XElement("FileToPrint", fileToPrint))
        File.WriteAllText(request, xml.ToString().Replace("</PrintRequest>", extraXml & "</PrintRequest>"))
        Return request
    End Function

    ''' <summary>Runs PrintHelperEx on the request as its users start it, and waits for it.</summary>
    Public Function RunPrintHelper(ByVal requestFile As String) As Integer
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, "PrintHelperEx.exe") & """ """ & requestFile & """")
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using run As Process = Process.Start(info)
            If Not run.WaitForExit(300000) Then run.Kill()
            Return run.ExitCode
        End Using
    End Function

    ''' <summary>The log that CLog writes.</summary>
    Public Function LogText() As String
        Dim logFile As String = ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False) & "ElnetoLog.txt"
        logFile = logFile.Replace("\", "/")
        Return If(File.Exists(logFile), File.ReadAllText(logFile), "")
    End Function

    ''' <summary>The folder where the cups-pdf queue leaves each job.</summary>
    Public ReadOnly Property PrintedDir As String
        Get
            Return If(Environment.GetEnvironmentVariable("CUPS_PDF_DIR"), "/root/PDF")
        End Get
    End Property

    ''' <summary>The printed PDF whose job title holds the token, once it is complete.</summary>
    Public Function WaitForPrintedPdf(ByVal token As String, Optional ByVal timeoutSeconds As Integer = 90) As String
        Dim until As Date = Now.AddSeconds(timeoutSeconds)
        Do While Now < until
            If Directory.Exists(PrintedDir) Then
                For Each pdf As String In Directory.GetFiles(PrintedDir, "*" & token & "*.pdf")
                    If PdfPageSizes(pdf).Count > 0 Then Return pdf
                Next
            End If
            Threading.Thread.Sleep(500)
        Loop
        Return Nothing
    End Function

    ''' <summary>The size of each page in points, read with pdfinfo; empty when it cannot be read.</summary>
    Public Function PdfPageSizes(ByVal pdf As String) As List(Of SizeF)
        Dim sizes As New List(Of SizeF)
        Dim output As String = RunTool("pdfinfo", "-f 1 -l 9999 """ & pdf & """")
        For Each line As String In output.Split(ControlChars.Lf)
            Dim m = System.Text.RegularExpressions.Regex.Match(line, "^Page\s+\d+ size:\s+([\d.]+) x ([\d.]+)")
            If m.Success Then sizes.Add(New SizeF(CSng(Val(m.Groups(1).Value)), CSng(Val(m.Groups(2).Value))))
        Next
        Return sizes
    End Function

    Public Function RunTool(ByVal tool As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(tool, arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using run As Process = Process.Start(info)
            Dim output As String = run.StandardOutput.ReadToEnd()
            run.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>A PDF whose pages have the given sizes in points, each showing "Page N".</summary>
    Public Sub MakePdf(ByVal pdf As String, ByVal ParamArray pageSizes() As Size)
        Dim objects As New List(Of String)
        Dim pageCount As Integer = pageSizes.Length
        objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
        Dim kids As New StringBuilder
        For i As Integer = 0 To pageCount - 1
            kids.Append(4 + i * 2 & " 0 R ")
        Next
        objects.Add("<< /Type /Pages /Kids [" & kids.ToString & "] /Count " & pageCount & " >>")
        objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>")
        For i As Integer = 0 To pageCount - 1
            Dim content As String = "BT /F1 36 Tf 72 " & (pageSizes(i).Height - 108) & " Td (Page " & (i + 1) & ") Tj ET"
            objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & pageSizes(i).Width & " " & pageSizes(i).Height &
                        "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + i * 2) & " 0 R >>")
            objects.Add("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream")
        Next
        WritePdf(pdf, objects)
    End Sub

    ''' <summary>A PDF file of these objects (numbered from 1, the first the catalog) with its cross-reference table.</summary>
    Public Sub WritePdf(ByVal pdf As String, ByVal objects As IList(Of String))
        Dim body As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Count - 1
            offsets.Add(body.Length)
            body.Append((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref As Integer = body.Length
        body.Append("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each offset As Integer In offsets
            body.Append(offset.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        body.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(pdf, body.ToString, Encoding.ASCII)
    End Sub
End Module
