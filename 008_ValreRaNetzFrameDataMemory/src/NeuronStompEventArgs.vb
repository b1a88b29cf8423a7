''' <summary>
''' Serializable event data carrying one key string, fixed when constructed.
''' </summary>
<Serializable()> _
Public Class NeuronStompEventArgs
	Inherits EventArgs

	Sub New(key As String)

		Me.mKey = key

	End Sub

	Private ReadOnly mKey As String
	Public ReadOnly Property Key As String
		Get
			Return Me.mKey
		End Get
	End Property

End Class
