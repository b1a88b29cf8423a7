Imports System.Windows.Forms

''' <summary>
''' Implementers must declare exactly this return type; a subclass type will not match.
''' </summary>
Public Interface aOCADocStateMDIChild

	'Wrapper for OCADocStateMDIChild
	Function Load() As Desk.OCADocStateMDIChild

End Interface
