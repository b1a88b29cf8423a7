' A serializable State built from a document path, which always passes True as the second argument
' to the base constructor.
Namespace ValreRa.NetzFrame.Data.HardDrive
    <Serializable()> _
    Public Class Doc
        Inherits State

#Region "     Private"
#End Region

#Region "     Properties"

#End Region

#Region "     Methods"
        Public Sub New(ByVal DocPathFileName As String)
            MyBase.New(DocPathFileName, True)
        End Sub

#End Region
    End Class
End Namespace
