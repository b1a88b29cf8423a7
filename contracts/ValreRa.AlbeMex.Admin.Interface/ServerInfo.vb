Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.AlbeMex.Connections

Namespace Com

    ''' <summary>
    ''' What the administration host tells its desk about itself in one call; OK is False when it
    ''' could not tell.
    ''' </summary>
    <Serializable()> Public Class ServerInfo
        Public OK As Boolean
        Public MachineDomainName As String
        Public StateFromServer As State
        Public WWDConnections As WWDConnections
        Public HTTPChannelIsOpen As Boolean
        Public HTTPChannelPort As Short
    End Class

End Namespace
