' Page selection shared by the Gnostice stand-ins PDFPrinter and DocumentPrinter.
Namespace Gnostice

    Friend Module PageNumbers

        ''' <summary>
        ''' The pages (1-based, ascending, optionally reversed) of range "from-to" (either order;
        ''' "" for all) that are at most total and odd (oddEven 1), even (2) or any (otherwise).
        ''' </summary>
        Friend Function Choose(ByVal total As Integer, ByVal range As String, ByVal oddEven As Integer, ByVal reverse As Boolean) As List(Of Integer)
            Dim first As Integer = 1, last As Integer = total
            If range <> "" Then
                Dim ends As String() = range.Split("-"c)
                first = Math.Min(CInt(ends(0)), CInt(ends(1)))
                last = Math.Max(CInt(ends(0)), CInt(ends(1)))
            End If
            Dim pages As New List(Of Integer)
            For p As Integer = Math.Max(1, first) To Math.Min(total, last)
                If (oddEven <> 1 OrElse p Mod 2 = 1) AndAlso (oddEven <> 2 OrElse p Mod 2 = 0) Then pages.Add(p)
            Next
            If reverse Then pages.Reverse()
            Return pages
        End Function

    End Module

End Namespace
