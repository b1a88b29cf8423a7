''' <summary>
''' The states that WWDChannelControl.SetGUI shows; the Set… names are those the Connections
''' window (003) gives to the same states.
''' </summary>
Public Enum GUISetType
    NotConnected
    HTTPChannel
    HTTPSChannel
    HTTPChannelON
    HTTPSChannelON
    HTTPChannelOFF
    HTTPSChannelOFF
    HTTPChannelNotConfigured
    HTTPSChannelNotConfigured
    HTTPSChannelFailed
    Reset
    SetHTTPChannelOpen = HTTPChannel
    SetHTTPSChannelOpen = HTTPSChannel
    SetHTTPChannelOFF = HTTPChannelOFF
    SetHTTPSChannelOFF = HTTPSChannelOFF
    SetHTTPChannelNotConfigured = HTTPChannelNotConfigured
    SetHTTPSChannelNotConfigured = HTTPSChannelNotConfigured
    SetHTTPSChannelFailed = HTTPSChannelFailed
    SetDisableAllGuis = Reset
End Enum
