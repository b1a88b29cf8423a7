Imports System.Collections.Specialized

''' <summary>
''' Unlike the other contracts, this one returns a string list, not a UI element.
''' </summary>
Public Interface aStringCollection

	'Wrapper for StringCollection
	Function Load() As StringCollection

End Interface
