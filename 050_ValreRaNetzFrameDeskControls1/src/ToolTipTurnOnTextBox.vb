' A tooltip text box that shows the tooltip only when the text is longer than a set number of
' characters (25 by default) and clears it otherwise.
Option Strict On

<Serializable()> Public Class ToolTipTurnOnTextBox
    Inherits ToolTipTextBox

#Region " Windows Form Designer generated code "

    Public Sub New()

        MyBase.New()

        ' ?This call is required by the Windows Form Designer.
        InitializeComponent()


        ' ?Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The length limit is Int16, so values above 32767 cannot be set.
    ''' </summary>
    Private mintTTonLength As Int16 = 25

    Public Property ToolTipTurnOnLength() As Int16
        Get
            Return mintTTonLength
        End Get
        Set(ByVal value As Int16)
            mintTTonLength = value
        End Set
    End Property

#End Region

#Region " Event Handlers "

    Private Sub ToolTipTurnOnTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged

        Try
            ' The test is strict: 25 characters shows no tooltip and 26 characters shows one.
            If MyBase.Text.Length > mintTTonLength Then
                ToolTip1.SetToolTip(Me, MyBase.Text)
                Return
            End If

            ' An empty string removes the tooltip for short text.
            ToolTip1.SetToolTip(Me, "")

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

End Class
