Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Registration
Imports ValreRa.AlbeMex.Connections

Namespace [Interface]

    ''' <summary>
    ''' The administration host as its remote clients see it: the WWD connections and the server
    ''' State, the client channels, the wrong-key log, the registration and the server's messages
    ''' (031 Host serves it over TCP, 014 Proxy calls it).
    ''' </summary>
    Public Interface WWD_Administration

        ReadOnly Property CanConnect() As Boolean
        ''' <summary>
        ''' Its Com.ServerInfo carries the machine name, the server State, the WWD connections and
        ''' the HTTP channel's state and port in one object, with OK False when they could not be
        ''' told.
        ''' </summary>
        ReadOnly Property ServerInfo() As Com.ServerInfo
        ReadOnly Property Messages() As BoolMessages
        Sub ClearMessages()

        ReadOnly Property WWDConnection(ByVal WWDKey As String) As DBConnectConfigReturn
        ''' <summary>
        ''' WriteToDisk is True when omitted; the tests read this State, change one entry with Str
        ''' and assign it back, so a plain set uses that default.
        ''' </summary>
        Property StateFromServer(Optional ByVal WriteToDisk As Boolean = True) As State
        Function Update_WWDConnections(ByVal WWDConnections As WWDConnections, Optional ByVal FromRemote As Boolean = True) As BoolMessage
        Function ResetDataMode() As BoolMessage
        Function TestDBConnection(ByVal DBConnectConfig As DBConnectConfig) As BoolMessages

        ReadOnly Property HTTPChannelIsOpen() As Boolean
        Function OpenHTTPChannel(ByVal HTTPChannelPort As Short) As BoolMessage
        Function CloseHTTPChannel() As BoolMessage
        Function OpenHTTPSChannel(ByVal HTTPSChannelPort As Short, ByVal DomainHost As String) As BoolMessage
        Function CloseHTTPSChannel() As BoolMessage

        ''' <summary>
        ''' The tests call this with a key that no connection has, and then find 'Wrong Key Sent :
        ''' NoSuchKey' in the desk's wrong-key window.
        ''' </summary>
        Sub ReceivedWrongKey(ByVal WrongWWDKeySent As String)
        ReadOnly Property WrongKeysSent() As String()
        Function ResetWrongKeyWarning() As BoolMessage
        Function ClearWrongKeysSent() As BoolMessage

        ''' <summary>
        ''' PKey and RegisteredEmailAddress are both Nothing when omitted.
        ''' </summary>
        Property EncryptedRegistrationKey(Optional ByVal PKey As String = Nothing, Optional ByVal RegisteredEmailAddress As String = Nothing) As String
        ReadOnly Property RegistrationInfo() As Info

        Sub RaiseException(ByVal Ex As Exception)
        Sub RaiseException(ByVal Message As String)
        Sub RaiseMessage(ByVal What As String)

    End Interface

End Namespace
