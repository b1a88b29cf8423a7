''' <summary>
''' Serializable event data holding an item's new and old key, both fixed at construction.
''' </summary>
<Serializable> _
Public Class ItemKeyChangedEventArgs
	Inherits EventArgs

	''' <summary>
	''' The new key comes before the old key, so callers must not swap them.
	''' </summary>
	Public Sub New(newKey As String, oldKey As String)

		Me.mNewKey = newKey
		Me.mOldKey = oldKey

	End Sub

	Private ReadOnly mNewKey As String
	Public ReadOnly Property NewKey As String
		Get
			Return Me.mNewKey
		End Get
	End Property

	Private ReadOnly mOldKey As String
	Public ReadOnly Property OldKey As String
		Get
			Return Me.mOldKey
		End Get
	End Property

End Class
