Imports System.Windows.Forms

''' <summary>
''' Syztem is resolved through the enclosing namespaces, not the System namespace.
''' </summary>
Public Interface aObjectZ

	'Wrapper for ObjectZ
	Function Load() As Syztem.ObjectZ

End Interface
