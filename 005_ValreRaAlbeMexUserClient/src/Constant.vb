Option Explicit On 
Option Strict On

Public Interface Extended

    ReadOnly Property Sprocket() As Client.Sprocket

End Interface

<Serializable()> _
Public Enum ProtocolType As Integer
    Null = 0
    HTTP = 1
    HTTPS = 2
    ' The name that the PayDesk and error report clients give to the SSL channel on port 443.
    TCP = HTTPS
End Enum
