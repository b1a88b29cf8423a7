Imports System.Windows.Forms

''' <summary>
''' The return type is Object, so callers must cast or late bind to use members.
''' </summary>
Public Interface aObject

	'Wrapper for Object
	Function Load() As Object

End Interface
