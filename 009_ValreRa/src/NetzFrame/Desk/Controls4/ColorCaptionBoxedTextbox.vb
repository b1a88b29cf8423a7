' A control class with the same caption-color logic as the boxed combo box. A Caption_Color value
' is stored and then mapped to a ForeColor on GroupBox1, and a ResetCaption event from the base
' returns it to Defalt. Errors in the setter and in the reset handler go to RaiseException. The
' base Exception event is routed to Xception.Handler.
Option Explicit On 

Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
    <Serializable()> Public Class ColorCaptionBoxedTextbox

        Public Sub New()
            MyBase.New()

            InitializeComponent()
        End Sub

#Region " Set Caption Color "

        ''' <summary>
        ''' The getter returns menuCaptionColor as it was last assigned, so it reports the requested
        ''' enumeration value rather than reading back GroupBox1.ForeColor.
        ''' </summary>
        Dim menuCaptionColor, menuEnterCaptionColor As Caption_Color
#Region "CaptionColor"

        ''' <summary>
        ''' Colors:
        ''' Red
        ''' Black
        ''' Purple
        ''' etc
        ''' Or default value from Control.DefaultForeColor. 
        ''' </summary>
        Public Property CaptionColor() As ValreRa.NetzFrame.Desk.Controls4.Caption_Color
            Get
                CaptionColor = menuCaptionColor
            End Get
            Set(ByVal Value As ValreRa.NetzFrame.Desk.Controls4.Caption_Color)
                Try
                    ' The field is written first, so it keeps the value even when no Case matches
                    ' and the color is left as it was. For example, Brown stores Brown but paints
                    ' RosyBrown.
                    menuCaptionColor = Value
                    Select Case Value
                        Case Caption_Color.Defalt
                            Me.GroupBox1.ForeColor = Control.DefaultForeColor

                        Case Caption_Color.Black
                            Me.GroupBox1.ForeColor = Color.Black

                        Case Caption_Color.Purple
                            Me.GroupBox1.ForeColor = Color.Purple

                        Case Caption_Color.Green
                            Me.GroupBox1.ForeColor = Color.ForestGreen

                        Case Caption_Color.Red
                            Me.GroupBox1.ForeColor = Color.Red

                        Case Caption_Color.Blue
                            Me.GroupBox1.ForeColor = Color.RoyalBlue

                        Case Caption_Color.Brown
                            Me.GroupBox1.ForeColor = Color.RosyBrown

                    End Select

                Catch ex As Exception
                    Me.RaiseException(ex)
                End Try
            End Set
        End Property
#End Region

#Region " ResetCaption "

        Private Sub Me_ResetCaption() Handles MyBase.ResetCaption
            Try

                ' Going through the property keeps the stored value and the displayed color in
                ' step.
                Me.CaptionColor = Caption_Color.Defalt

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try

        End Sub
        ''' <summary>
        ''' Any exception the base class reports ends up in Xception.Handler.
        ''' </summary>
        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            Xception.Handler(Ex)
        End Sub

#End Region

#End Region

    End Class
End Namespace
