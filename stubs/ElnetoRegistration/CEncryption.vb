Imports System.Text

''' <summary>
''' Stand-in for the maker's registration library, which is not here. A request carries its
''' password as Base64 of the UTF-8 text; Decrypt gives the text back.
''' </summary>
Public Class CEncryption
    Public Function Decrypt(ByVal encrypted As String) As String
        Return Encoding.UTF8.GetString(Convert.FromBase64String(encrypted))
    End Function
End Class
