Imports ValreRa.NetzFrame.Data.Com

''' <summary>
''' AlbeMex Stub that the administration Host publishes on its HTTP channel, the counterpart of
''' Server.SSL.Stub that IIS hosts.
''' </summary>
Public NotInheritable Class Stub : Inherits Base

    ''' <summary>
    ''' Returns True to indicate that this WorldWide Server can be connected to remote Servers.
    ''' </summary>
    Public Overrides ReadOnly Property CanConnect() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Enables or disables remote access to the server:
    ''' Enables by entering Key 32766 and disables with any other number.
    ''' </summary>
    Public Overrides Function [Enable](ByVal Port As Short) As BoolMessage
        Dim result As New BoolMessage

        Try
            Enabled = (Port = 32766)
            Message = If(Enabled, "OK", "No")

            result.Succeeded = Enabled
            result.Message = Message

        Catch wrror As Exception
            Me.RaiseException(wrror)
        End Try

        Return result
    End Function

End Class
