Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports StubSupport

Namespace Gnostice.PDFOne

    ''' <summary>What a page rendering shows (kept; the renderer, pdftoppm, always draws everything).</summary>
    Public Enum ItemsToRender
        Text = 1
        Images = 2
        ImagesAndText = 3
        Shapes = 4
        All = 7
    End Enum

    ''' <summary>The colour depth of rendered images (kept; pages are rendered in colour).</summary>
    Public Enum ColorMode
        Monochrome = 0
        Grayscale = 1
        LowColor = 2
        HighColor = 3
    End Enum

    Public Enum PDFFormFieldType
        Unknown = 0
        TextField = 1
        CheckBox = 2
        RadioButton = 3
        ListBox = 4
        ComboBox = 5
        PushButton = 6
        Signature = 7
    End Enum

    ''' <summary>A form field of a document as read from its AcroForm.</summary>
    Public Class PDFFormField
        Public Property FieldName As String = ""
        Public Property FieldValue As String = ""
        Public Property FieldType As PDFFormFieldType
        ''' <summary>The page (1-based) whose widget shows the field, 0 when unknown.</summary>
        Public Property PageNum As Integer
    End Class

    Public Class PDFFormTextField
        Inherits PDFFormField
    End Class

    ''' <summary>
    ''' A PDF document for reading and flattening its form fields. The document is held as a
    ''' private copy in a temporary file; the fields are read with qpdf's JSON output
    ''' (qpdf --json=2 --json-key=acroform) and flattened with
    ''' qpdf --generate-appearances --flatten-annotations=all. The license is not modelled.
    ''' </summary>
    Public Class PDFDocument
        Implements IDisposable

        Private m_file As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal license As String)
        End Sub

        Public Sub Load(ByVal fileName As String)
            Dim source As String = StubPages.NormalisePath(fileName)
            If Not File.Exists(source) Then Throw New FileNotFoundException("File not found: " & fileName, fileName)
            Using fs As New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Load(fs)
            End Using
        End Sub

        Public Sub Load(ByVal stream As Stream)
            Close()
            Dim copy As String = NewTempPdf()
            Using fs As New FileStream(copy, FileMode.Create, FileAccess.Write)
                stream.CopyTo(fs)
            End Using
            m_file = copy
        End Sub

        ''' <summary>The form fields on the pages named ("-" or "" for every page; "1,3-4" for some).</summary>
        Public Function GetAllFormFields(ByVal pageRange As String) As ArrayList
            Dim result As New ArrayList()
            Dim wanted As List(Of Integer) = Nothing
            If Not String.IsNullOrEmpty(pageRange) AndAlso pageRange.Trim() <> "-" Then wanted = PageNumbers.Parse(pageRange, Integer.MaxValue)
            For Each f As PDFFormField In ReadFields()
                If wanted Is Nothing OrElse wanted.Contains(f.PageNum) Then result.Add(f)
            Next
            Return result
        End Function

        ''' <summary>The form fields of one type on one page (1-based).</summary>
        Public Function GetAllFormFields(ByVal pageNum As Integer, ByVal fieldType As PDFFormFieldType) As ArrayList
            Dim result As New ArrayList()
            For Each f As PDFFormField In ReadFields()
                If f.PageNum = pageNum AndAlso f.FieldType = fieldType Then result.Add(f)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Makes the fields' values part of the page content: appearances are generated for the
        ''' fields and every annotation is flattened (qpdf can only flatten the whole document, so
        ''' any page range flattens every page).
        ''' </summary>
        Public Sub FlattenFormFields(ByVal pageRange As String)
            RequireLoaded()
            Dim flat As String = NewTempPdf()
            RunQpdf(New String() {"--generate-appearances", "--flatten-annotations=all", m_file, flat})
            DeleteQuietly(m_file)
            m_file = flat
        End Sub

        Public Sub Save(ByVal stream As Stream)
            RequireLoaded()
            Using fs As New FileStream(m_file, FileMode.Open, FileAccess.Read)
                fs.CopyTo(stream)
            End Using
        End Sub

        Public Sub Save(ByVal fileName As String)
            RequireLoaded()
            File.Copy(m_file, fileName, True)
        End Sub

        Public Sub Close()
            If m_file IsNot Nothing Then DeleteQuietly(m_file)
            m_file = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Private Sub RequireLoaded()
            If m_file Is Nothing Then Throw New InvalidOperationException("No document is loaded.")
        End Sub

        Private Function ReadFields() As List(Of PDFFormField)
            RequireLoaded()
            Dim json As String = RunQpdf(New String() {"--json=2", "--json-key=acroform", m_file, "-"})
            Dim fields As New List(Of PDFFormField)
            Dim root As XElement
            Using reader As XmlDictionaryReader = JsonReaderWriterFactory.CreateJsonReader(Encoding.UTF8.GetBytes(json), XmlDictionaryReaderQuotas.Max)
                root = XElement.Load(reader)
            End Using
            Dim acroform As XElement = root.Element("acroform")
            If acroform Is Nothing OrElse acroform.Element("fields") Is Nothing Then Return fields
            For Each item As XElement In acroform.Element("fields").Elements()
                Dim kind As String = JsonText(item.Element("fieldtype"))
                Dim field As PDFFormField
                Dim type As PDFFormFieldType
                Select Case kind
                    Case "/Tx"
                        type = PDFFormFieldType.TextField
                    Case "/Ch"
                        type = If(JsonText(item.Element("fieldflags")) <> "" AndAlso (CInt(Val(JsonText(item.Element("fieldflags")))) And &H20000) <> 0, PDFFormFieldType.ComboBox, PDFFormFieldType.ListBox)
                    Case "/Btn"
                        If JsonText(item.Element("ischeckbox")) = "true" Then
                            type = PDFFormFieldType.CheckBox
                        ElseIf JsonText(item.Element("isradiobutton")) = "true" Then
                            type = PDFFormFieldType.RadioButton
                        Else
                            type = PDFFormFieldType.PushButton
                        End If
                    Case "/Sig"
                        type = PDFFormFieldType.Signature
                    Case Else
                        type = PDFFormFieldType.Unknown
                End Select
                field = If(type = PDFFormFieldType.TextField, New PDFFormTextField(), New PDFFormField())
                field.FieldType = type
                field.FieldName = PdfString(JsonText(item.Element("fullname")))
                field.FieldValue = PdfString(JsonText(item.Element("value")))
                field.PageNum = CInt(Val(JsonText(item.Element("pageposfrom1"))))
                fields.Add(field)
            Next
            Return fields
        End Function

        Private Shared Function JsonText(ByVal e As XElement) As String
            If e Is Nothing OrElse CStr(e.Attribute("type")) = "null" Then Return ""
            Return e.Value
        End Function

        ''' <summary>qpdf's JSON strings: "u:text", "b:hex bytes", or a name "/Name".</summary>
        Private Shared Function PdfString(ByVal s As String) As String
            If s.StartsWith("u:") Then Return s.Substring(2)
            If s.StartsWith("b:") Then
                Dim hex As String = s.Substring(2)
                Dim bytes As New List(Of Byte)
                For i As Integer = 0 To hex.Length - 2 Step 2
                    bytes.Add(Convert.ToByte(hex.Substring(i, 2), 16))
                Next
                Return Encoding.GetEncoding("ISO-8859-1").GetString(bytes.ToArray())
            End If
            If s.StartsWith("/") Then Return s.Substring(1)
            Return s
        End Function

        ''' <summary>Runs qpdf; exit code 3 (warnings) counts as success. Returns what it wrote.</summary>
        Friend Shared Function RunQpdf(ByVal args As IEnumerable(Of String)) As String
            Dim stdOut As String = "", stdErr As String = ""
            Dim rc As Integer = StubPages.RunTool("qpdf", args, stdOut, stdErr)
            If rc <> 0 AndAlso rc <> 3 Then Throw New InvalidOperationException("qpdf failed (exit code " & rc & "): " & stdErr.Trim())
            Return stdOut
        End Function

        Friend Shared Function NewTempPdf() As String
            Return Path.Combine(Path.GetTempPath(), "pdfone-" & Guid.NewGuid().ToString("N") & ".pdf")
        End Function

        Friend Shared Sub DeleteQuietly(ByVal fileName As String)
            Try
                If File.Exists(fileName) Then File.Delete(fileName)
            Catch
            End Try
        End Sub
    End Class

End Namespace
