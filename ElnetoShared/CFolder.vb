''' <summary>
''' An Outlook folder as the programs keep it in their settings: its name and the two IDs that
''' NameSpace.GetFolderFromID takes.
''' </summary>
Public Class CFolder
    Public Property Name As String = ""
    Public Property EntryId As String = ""
    Public Property StoreId As String = ""

    ''' <summary>
    ''' The Outlook type name of an item, e.g. "MailItem", "MeetingItem", "StorageItem": the
    ''' class name the item reports, without the "_" or "Class" the interop names may carry.
    ''' </summary>
    Public Shared Function OutlookTypeName(ByVal item As Object) As String
        If item Is Nothing Then Return "Nothing"
        Dim name As String = TypeName(item)
        If name.StartsWith("_") Then name = name.Substring(1)
        If name.EndsWith("Class") AndAlso name.Length > 5 Then name = name.Substring(0, name.Length - 5)
        Return name
    End Function
End Class
