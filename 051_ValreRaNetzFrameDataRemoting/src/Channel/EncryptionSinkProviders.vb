Imports System
Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Messaging
Imports System.Security.Cryptography

Namespace Channel

    ''' <summary>
    ''' The message streams of an encrypted channel: TripleDES with the key of a key file as
    ''' KeyFileGenerator writes it (the raw key bytes), and a new IV in front of every message.
    ''' </summary>
    Friend Class Cipher

        ''' <summary>
        ''' Holds the raw key bytes from the file. TripleDES accepts only 16- or 24-byte keys, so a
        ''' key file of any other length makes the Key setter throw on the first Encrypt or Decrypt.
        ''' </summary>
        Private marrKey As Byte()

        Public Sub New(ByVal KeyPathFileName As String)
            ' The key file is read when the Cipher is built, and a missing file fails then. The
            ' providers build a Cipher for each sink they create.
            marrKey = File.ReadAllBytes(KeyPathFileName)
        End Sub

        ''' <summary>
        ''' Returns a stream of the IV followed by the ciphertext. For example, 20 plain bytes get
        ''' PKCS7-padded to 24, and with the 8-byte IV in front the result is 32 bytes.
        ''' </summary>
        Public Function Encrypt(ByVal Plain As Stream) As Stream
            ' Each call makes a new algorithm object, so concurrent calls through one sink share
            ' only the key array.
            Dim lobjAlgorithm As New TripleDESCryptoServiceProvider
            lobjAlgorithm.Key = marrKey
            ' A fresh IV for each message makes equal messages encrypt differently. Decrypt reads
            ' the IV back from the front of the stream.
            lobjAlgorithm.GenerateIV()
            Dim lobjResult As New MemoryStream
            lobjResult.Write(lobjAlgorithm.IV, 0, lobjAlgorithm.IV.Length)
            ' The CryptoStream is left open because closing it would also close lobjResult.
            Dim lobjCrypto As New CryptoStream(lobjResult, lobjAlgorithm.CreateEncryptor, CryptoStreamMode.Write)
            ' Plain is read from its current position to its end.
            Plain.CopyTo(lobjCrypto)
            ' Writes the padded last block. Without this step the final partial block would be
            ' missing and decryption would fail.
            lobjCrypto.FlushFinalBlock()
            ' Rewinds the stream so the next reader starts at the IV.
            lobjResult.Position = 0
            Return lobjResult
        End Function

        Public Function Decrypt(ByVal Encrypted As Stream) As Stream
            Dim lobjAlgorithm As New TripleDESCryptoServiceProvider
            lobjAlgorithm.Key = marrKey
            ' BlockSize is 64 bits for TripleDES, so 64 \ 8 - 1 = 7 declares an 8-byte array, the
            ' same length Encrypt wrote in front.
            Dim larrIV(lobjAlgorithm.BlockSize \ 8 - 1) As Byte
            ' Input shorter than one IV is rejected before any decryption starts.
            If Encrypted.Read(larrIV, 0, larrIV.Length) <> larrIV.Length Then Throw New CryptographicException("Encrypted message too short.")
            lobjAlgorithm.IV = larrIV
            Dim lobjResult As New MemoryStream
            ' Reading through the decryptor removes the padding. A wrong key or damaged data
            ' surfaces as a CryptographicException from CopyTo.
            Dim lobjCrypto As New CryptoStream(Encrypted, lobjAlgorithm.CreateDecryptor, CryptoStreamMode.Read)
            lobjCrypto.CopyTo(lobjResult)
            ' Closing the stream read gives its connection back (an HTTP client holds two a host).
            Encrypted.Close()
            ' Rewinds the stream so the formatter above reads the plain message from its start.
            lobjResult.Position = 0
            Return lobjResult
        End Function

    End Class

    ''' <summary>
    ''' Goes after the client formatter sink: encrypts the requests and decrypts the responses.
    ''' Errors are raised as the Exception event, and the call fails with them.
    ''' </summary>
    Public Class EncryptionClientSinkProvider
        Inherits Syztem.ObjectZ
        Implements IClientChannelSinkProvider

        ''' <summary>
        ''' Only the path is kept, so each sink created gets its own Cipher and reads the key file
        ''' at that moment.
        ''' </summary>
        Private mstrKeyPathFileName As String
        Private mobjNext As IClientChannelSinkProvider

        Public Sub New(ByVal KeyPathFileName As String)
            mstrKeyPathFileName = KeyPathFileName
        End Sub

        ''' <summary>
        ''' The channel sets this when it links the providers. CreateSink calls through it and needs
        ''' it set.
        ''' </summary>
        Public Property [Next]() As IClientChannelSinkProvider Implements IClientChannelSinkProvider.Next
            Get
                Return mobjNext
            End Get
            Set(ByVal Value As IClientChannelSinkProvider)
                mobjNext = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing when the channel below does not serve the URL.
        ''' </summary>
        Public Function CreateSink(ByVal Channel As IChannelSender, ByVal URL As String, ByVal RemoteChannelData As Object) As IClientChannelSink Implements IClientChannelSinkProvider.CreateSink
            ' Builds the rest of the chain first and wraps it, so requests reach this sink already
            ' formatted and responses are decrypted before the formatter sees them.
            Dim lobjNextSink As IClientChannelSink = mobjNext.CreateSink(Channel, URL, RemoteChannelData)
            If lobjNextSink Is Nothing Then Return Nothing
            Return New Sink(Me, lobjNextSink, New Cipher(mstrKeyPathFileName))
        End Function

        Private Class Sink
            Implements IClientChannelSink

            ''' <summary>
            ''' Kept so a failure can be raised as the provider's Exception event.
            ''' </summary>
            Private mobjProvider As EncryptionClientSinkProvider
            Private mobjNextSink As IClientChannelSink
            Private mobjCipher As Cipher

            Public Sub New(ByVal Provider As EncryptionClientSinkProvider, ByVal NextSink As IClientChannelSink, ByVal aCipher As Cipher)
                mobjProvider = Provider
                mobjNextSink = NextSink
                mobjCipher = aCipher
            End Sub

            Public Sub ProcessMessage(ByVal Msg As IMessage, ByVal RequestHeaders As ITransportHeaders, ByVal RequestStream As Stream, ByRef ResponseHeaders As ITransportHeaders, ByRef ResponseStream As Stream) Implements IClientChannelSink.ProcessMessage
                Try
                    ' Encrypts the request on its way down. The response stream the sinks below
                    ' return is then replaced with its decrypted form.
                    mobjNextSink.ProcessMessage(Msg, RequestHeaders, mobjCipher.Encrypt(RequestStream), ResponseHeaders, ResponseStream)
                    ResponseStream = mobjCipher.Decrypt(ResponseStream)
                Catch Ex As Exception
                    mobjProvider.RaiseException(Ex)
                    ' A bare Throw keeps the original stack trace, so the remoting call fails with
                    ' the same exception the event reported.
                    Throw
                End Try
            End Sub

            Public Sub AsyncProcessRequest(ByVal SinkStack As IClientChannelSinkStack, ByVal Msg As IMessage, ByVal Headers As ITransportHeaders, ByVal Stream As Stream) Implements IClientChannelSink.AsyncProcessRequest
                Try
                    ' Pushing this sink with no state registers it for the reply, which comes back
                    ' through AsyncProcessResponse to be decrypted.
                    SinkStack.Push(Me, Nothing)
                    mobjNextSink.AsyncProcessRequest(SinkStack, Msg, Headers, mobjCipher.Encrypt(Stream))
                Catch Ex As Exception
                    mobjProvider.RaiseException(Ex)
                    Throw
                End Try
            End Sub

            Public Sub AsyncProcessResponse(ByVal SinkStack As IClientResponseChannelSinkStack, ByVal State As Object, ByVal Headers As ITransportHeaders, ByVal Stream As Stream) Implements IClientChannelSink.AsyncProcessResponse
                Try
                    ' Decrypts the reply and hands it on up the stack to the sinks pushed before
                    ' this one.
                    SinkStack.AsyncProcessResponse(Headers, mobjCipher.Decrypt(Stream))
                Catch Ex As Exception
                    mobjProvider.RaiseException(Ex)
                    Throw
                End Try
            End Sub

            Public Function GetRequestStream(ByVal Msg As IMessage, ByVal Headers As ITransportHeaders) As Stream Implements IClientChannelSink.GetRequestStream
                ' Nothing lets the formatter serialize into a stream of its own, which
                ' ProcessMessage then encrypts.
                Return Nothing
            End Function

            Public ReadOnly Property NextChannelSink() As IClientChannelSink Implements IClientChannelSink.NextChannelSink
                Get
                    Return mobjNextSink
                End Get
            End Property

            Public ReadOnly Property Properties() As Collections.IDictionary Implements IChannelSinkBase.Properties
                Get
                    ' No sink properties are offered.
                    Return Nothing
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' Goes before the server formatter sink: decrypts the requests and encrypts the responses.
    ''' Errors are raised as the Exception event, and the call fails with them.
    ''' </summary>
    Public Class EncryptionServerSinkProvider
        Inherits Syztem.ObjectZ
        Implements IServerChannelSinkProvider

        Private mstrKeyPathFileName As String
        Private mobjNext As IServerChannelSinkProvider

        Public Sub New(ByVal KeyPathFileName As String)
            mstrKeyPathFileName = KeyPathFileName
        End Sub

        Public Property [Next]() As IServerChannelSinkProvider Implements IServerChannelSinkProvider.Next
            Get
                Return mobjNext
            End Get
            Set(ByVal Value As IServerChannelSinkProvider)
                mobjNext = Value
            End Set
        End Property

        Public Function CreateSink(ByVal Channel As IChannelReceiver) As IServerChannelSink Implements IServerChannelSinkProvider.CreateSink
            ' Unlike the client provider, this wraps whatever the next provider returns without
            ' testing it for Nothing.
            Return New Sink(Me, mobjNext.CreateSink(Channel), New Cipher(mstrKeyPathFileName))
        End Function

        ''' <summary>
        ''' Adds nothing to the channel data.
        ''' </summary>
        Public Sub GetChannelData(ByVal ChannelData As IChannelDataStore) Implements IServerChannelSinkProvider.GetChannelData
        End Sub

        Private Class Sink
            Implements IServerChannelSink

            Private mobjProvider As EncryptionServerSinkProvider
            Private mobjNextSink As IServerChannelSink
            Private mobjCipher As Cipher

            Public Sub New(ByVal Provider As EncryptionServerSinkProvider, ByVal NextSink As IServerChannelSink, ByVal aCipher As Cipher)
                mobjProvider = Provider
                mobjNextSink = NextSink
                mobjCipher = aCipher
            End Sub

            Public Function ProcessMessage(ByVal SinkStack As IServerChannelSinkStack, ByVal RequestMsg As IMessage, ByVal RequestHeaders As ITransportHeaders, ByVal RequestStream As Stream, ByRef ResponseMsg As IMessage, ByRef ResponseHeaders As ITransportHeaders, ByRef ResponseStream As Stream) As ServerProcessing Implements IServerChannelSink.ProcessMessage
                Try
                    ' Pushing this sink routes an asynchronous reply back through
                    ' AsyncProcessResponse, where it is encrypted.
                    SinkStack.Push(Me, Nothing)
                    ' Decrypts the request before the formatter below deserializes it.
                    Dim lenuProcessing As ServerProcessing = mobjNextSink.ProcessMessage(SinkStack, RequestMsg, RequestHeaders, mobjCipher.Decrypt(RequestStream), ResponseMsg, ResponseHeaders, ResponseStream)
                    ' Only a Complete result carries a response stream here. OneWay has no
                    ' response, and an Async response is encrypted later in AsyncProcessResponse.
                    If lenuProcessing = ServerProcessing.Complete Then ResponseStream = mobjCipher.Encrypt(ResponseStream)
                    Return lenuProcessing
                Catch Ex As Exception
                    mobjProvider.RaiseException(Ex)
                    Throw
                End Try
            End Function

            Public Sub AsyncProcessResponse(ByVal SinkStack As IServerResponseChannelSinkStack, ByVal State As Object, ByVal Msg As IMessage, ByVal Headers As ITransportHeaders, ByVal Stream As Stream) Implements IServerChannelSink.AsyncProcessResponse
                Try
                    ' Encrypts the late response and passes it on up the stack.
                    SinkStack.AsyncProcessResponse(Msg, Headers, mobjCipher.Encrypt(Stream))
                Catch Ex As Exception
                    mobjProvider.RaiseException(Ex)
                    Throw
                End Try
            End Sub

            Public Function GetResponseStream(ByVal SinkStack As IServerResponseChannelSinkStack, ByVal State As Object, ByVal Msg As IMessage, ByVal Headers As ITransportHeaders) As Stream Implements IServerChannelSink.GetResponseStream
                ' Nothing lets the sinks below allocate the response stream themselves, and that
                ' stream is encrypted once it comes back up.
                Return Nothing
            End Function

            Public ReadOnly Property NextChannelSink() As IServerChannelSink Implements IServerChannelSink.NextChannelSink
                Get
                    Return mobjNextSink
                End Get
            End Property

            Public ReadOnly Property Properties() As Collections.IDictionary Implements IChannelSinkBase.Properties
                Get
                    ' No sink properties are offered.
                    Return Nothing
                End Get
            End Property

        End Class

    End Class

End Namespace
