Imports ValreRa.NetzFrame.Data.Screen

Namespace NetzFrame.Desk.Controls4

    ''' <summary>
    ''' 		Re-Usable Label for showing Keys to User when performing Updates to Database.
    ''' 		Can substituted with your own DLL of your choice.
    ''' </summary>
    <Serializable()> _
    Public Class RequiredOptionalKey

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Errors raised through the base control's Exception event end here and go to the shared
        ''' Xception handler.
        ''' </summary>
        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            Syztem.Xception.Handler(Ex)
        End Sub

    End Class

End Namespace
