Imports System.Windows.Forms

''' <summary>
''' Desk resolves through the enclosing namespaces, so moving this namespace can break it.
''' </summary>
Public Interface aFormZ

	'Wrapper for FormZ
	Function Load() As Desk.FormZ

End Interface
