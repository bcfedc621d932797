Namespace Gnostice

    ''' <summary>Page selection shared by PDFPrinter and DocumentPrinter.</summary>
    Friend Module PageNumbers

        ''' <summary>
        ''' The pages (1-based, in order, each once) a range names: "2-5", "1,3,7-9", "4-" (to the
        ''' end), "-" or "" (all). Pages past total are dropped.
        ''' </summary>
        Friend Function Parse(ByVal range As String, ByVal total As Integer) As List(Of Integer)
            Dim pages As New List(Of Integer)
            If String.IsNullOrEmpty(range) OrElse range.Trim() = "-" Then
                For p As Integer = 1 To total
                    pages.Add(p)
                Next
                Return pages
            End If
            For Each part As String In range.Split(","c)
                Dim item As String = part.Trim()
                If item = "" Then Continue For
                Dim first As Integer, last As Integer
                Dim dash As Integer = item.IndexOf("-"c)
                If dash < 0 Then
                    first = CInt(item)
                    last = first
                Else
                    Dim a As String = item.Substring(0, dash).Trim(), b As String = item.Substring(dash + 1).Trim()
                    first = If(a = "", 1, CInt(a))
                    last = If(b = "", total, CInt(b))
                End If
                If first > last Then
                    Dim t As Integer = first : first = last : last = t
                End If
                For p As Integer = Math.Max(1, first) To Math.Min(total, last)
                    If Not pages.Contains(p) Then pages.Add(p)
                Next
            Next
            Return pages
        End Function

        ''' <summary>The pages of a range (see Parse) that are odd (1), even (2) or all (0), optionally reversed.</summary>
        Friend Function Choose(ByVal total As Integer, ByVal range As String, ByVal oddEven As Integer, ByVal reverse As Boolean) As List(Of Integer)
            Dim pages As List(Of Integer) = Parse(range, total)
            If oddEven = 1 Then pages = pages.Where(Function(p) p Mod 2 = 1).ToList()
            If oddEven = 2 Then pages = pages.Where(Function(p) p Mod 2 = 0).ToList()
            If reverse Then pages.Reverse()
            Return pages
        End Function

    End Module

End Namespace
