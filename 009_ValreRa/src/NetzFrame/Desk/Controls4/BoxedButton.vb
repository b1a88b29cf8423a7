' Wraps one button in a captioned group box and exposes the box's caption, the button's text, its
' enabled state and its tooltip as properties. A button click is passed on as this control's own
' parameterless Click event. Any exception thrown by a Click handler goes through RaiseException,
' and the base Exception event routes it to Xception.Handler.
Imports System

Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Desk.Controls0

Namespace NetzFrame.Desk.Controls4
	<Serializable()> _
	Partial Public Class BoxedButton
		Inherits ValreRa.NetzFrame.Desk.Controls0.UserControlZ

		Public Sub New()
			MyBase.New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call

		End Sub

#Region " Declarations "

		Public Property Caption() As String
			Get
				Caption = Me.GroupBox1.Text
			End Get
			Set(ByVal Value As String)
				Me.GroupBox1.Text = Value
			End Set
		End Property

		Public Property ButtonText() As String
			Get
				Return Me.Button1.Text
			End Get
			Set(ByVal Value As String)
				Me.Button1.Text = Value
			End Set
		End Property


		Private mstrToolTipText As String
		Public Property ToolTipText() As String
			Get
				Return mstrToolTipText
			End Get
			Set(ByVal Value As String)
				mstrToolTipText = Value
				Me.ToolTip1.SetToolTip(Me.Button1, Value)
			End Set
		End Property

		''' <summary>
		''' Shadows the base Enabled so that only the inner button is switched; the user control's
		''' own Enabled is left untouched.
		''' </summary>
		Public Shadows Property Enabled() As Boolean
			Get
				Return Me.Button1.Enabled
			End Get
			Set(ByVal Value As Boolean)
				Me.Button1.Enabled = Value
			End Set
		End Property

#End Region

#Region " Form Events "

		Public Event Click()

		Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
			Try
				RaiseEvent Click()
			Catch ex As Exception
				Me.RaiseException(ex)
			End Try
		End Sub

#End Region

#Region " Exception Events "

		Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
			Xception.Handler(Ex)
		End Sub

#End Region

	End Class

End Namespace
