Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>The folder helpers under the name the remoting wrappers use.</summary>
    <Serializable()> _
    Public Class Directory
        Inherits Folder
    End Class

End Namespace
