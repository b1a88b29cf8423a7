Option Explicit On 

Imports ValreRa.NetzFrame.Syztem

Namespace NetzFrame.Desk.Controls4
    ''' <summary>
    ''' Card type picker with a fixed list of four types. The caption and required flag come from
    ''' the designer.
    ''' </summary>
    <Serializable()> Public Class CreditCardTypeCombobox

        Public Sub New()
            MyBase.New()

            'This call is required by the Component Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.Items.Add("Visa")
            Me.Items.Add("Mastercard")
            Me.Items.Add("Amex")
            Me.Items.Add("Discover")

        End Sub

        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            Xception.Handler(Ex)
        End Sub
    End Class
End Namespace
