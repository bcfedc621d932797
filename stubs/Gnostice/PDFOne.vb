Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports StubSupport

' Stand-in for Gnostice PDFOne's PDFDocument: form fields are read with qpdf's JSON output and
' flattened by qpdf, on a private temporary copy of the document. The licence is not modelled.
Namespace Gnostice.PDFOne

    ''' <summary>What a page rendering shows (not modelled: pdftoppm draws everything).</summary>
    Public Enum ItemsToRender
        ImagesAndText = 3
    End Enum

    ''' <summary>The colour depth of rendered pages (not modelled: they are rendered in colour).</summary>
    Public Enum ColorMode
        HighColor = 3
    End Enum

    Public Enum PDFFormFieldType
        Unknown = 0
        TextField = 1
    End Enum

    Public Class PDFFormField
        Public Property FieldName As String
        Public Property FieldValue As String
        Friend Property FieldType As PDFFormFieldType
        ''' <summary>The page (1-based) that shows the field.</summary>
        Friend Property PageNum As Integer
    End Class

    Public Class PDFFormTextField
        Inherits PDFFormField
    End Class

    Public Class PDFDocument
        Private m_file As String

        Public Sub New(ByVal license As String)
        End Sub

        Public Sub Load(ByVal fileName As String)
            Using fs As FileStream = File.OpenRead(fileName)
                Load(fs)
            End Using
        End Sub

        Public Sub Load(ByVal stream As Stream)
            m_file = StubPages.TempCopy(stream)
        End Sub

        ''' <summary>Every form field (the caller asks for every page, "-").</summary>
        Public Function GetAllFormFields(ByVal pageRange As String) As ArrayList
            Return New ArrayList(ReadFields())
        End Function

        ''' <summary>The form fields of one type on one page (1-based).</summary>
        Public Function GetAllFormFields(ByVal pageNum As Integer, ByVal fieldType As PDFFormFieldType) As ArrayList
            Return New ArrayList(ReadFields().Where(Function(f) f.PageNum = pageNum AndAlso f.FieldType = fieldType).ToList())
        End Function

        ''' <summary>Makes the fields' values page content: qpdf flattens every annotation of every page.</summary>
        Public Sub FlattenFormFields(ByVal pageRange As String)
            Dim flat As String = StubPages.TempPath(".pdf")
            StubPages.RunTool("qpdf", {"--generate-appearances", "--flatten-annotations=all", m_file, flat}, 3)
            File.Delete(m_file)
            m_file = flat
        End Sub

        Public Sub Save(ByVal stream As Stream)
            Using fs As FileStream = File.OpenRead(m_file)
                fs.CopyTo(stream)
            End Using
        End Sub

        Public Sub Close()
            If m_file IsNot Nothing Then File.Delete(m_file)
            m_file = Nothing
        End Sub

        Public Sub Dispose()
            Close()
        End Sub

        Private Function ReadFields() As List(Of PDFFormField)
            ' qpdf exits with 3 when it only warns.
            Dim json As String = StubPages.RunTool("qpdf", {"--json=2", "--json-key=acroform", m_file, "-"}, 3)
            Dim root As XElement
            Using reader As XmlDictionaryReader = JsonReaderWriterFactory.CreateJsonReader(Encoding.UTF8.GetBytes(json), XmlDictionaryReaderQuotas.Max)
                root = XElement.Load(reader)
            End Using
            Dim fields As New List(Of PDFFormField)
            For Each item As XElement In root.Element("acroform").Element("fields").Elements()
                Dim isText As Boolean = item.Element("fieldtype").Value = "/Tx"
                Dim field As PDFFormField = If(isText, New PDFFormTextField(), New PDFFormField())
                field.FieldType = If(isText, PDFFormFieldType.TextField, PDFFormFieldType.Unknown)
                field.FieldName = PdfString(item.Element("fullname").Value)
                field.FieldValue = PdfString(item.Element("value").Value)
                field.PageNum = CInt(Val(item.Element("pageposfrom1").Value))
                fields.Add(field)
            Next
            Return fields
        End Function

        ''' <summary>qpdf's JSON strings: "u:text", "b:hex bytes", or a name "/Name".</summary>
        Private Shared Function PdfString(ByVal s As String) As String
            If s.StartsWith("u:") Then Return s.Substring(2)
            If s.StartsWith("/") Then Return s.Substring(1)
            If Not s.StartsWith("b:") Then Return s
            Dim bytes As Byte() = Enumerable.Range(0, (s.Length - 2) \ 2).Select(Function(i) Convert.ToByte(s.Substring(2 + 2 * i, 2), 16)).ToArray()
            Return Encoding.GetEncoding("ISO-8859-1").GetString(bytes)
        End Function
    End Class

End Namespace
