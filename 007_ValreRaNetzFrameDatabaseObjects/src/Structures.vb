''' <summary>
''' Serializable value types: a connection check's outcome with the detected provider and product,
''' and a numbered message. (17)
''' </summary>
<Serializable()> _
Public Structure Ping
    Public Connection_Succeeded As Boolean
    Public DatabaseProductType As DatabaseProductType
    Public DataProviderType As DataProviderType
    Public DatabaseProductDescription As String
End Structure

<Serializable()> _
Public Structure PrintMessage
    Public Number As Integer
    Public Text As String
End Structure
