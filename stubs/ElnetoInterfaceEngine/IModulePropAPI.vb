''' <summary>
''' Stand-in for the host's contract with a property page it loads (the host is not here). The
''' host creates the page, hands it a host object through SetHost, and calls the other members.
''' </summary>
Public Interface IModulePropAPI
    Sub SetHost(ByRef theHost As Object)
    WriteOnly Property Enabled() As Boolean
    Sub Apply()
    Sub LoadValues()
    Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String
End Interface
