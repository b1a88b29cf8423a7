Imports System.Windows.Forms

''' <summary>
''' The declared type is Desk.OCAStateMDIChild, resolved like the other Desk names.
''' </summary>
Public Interface aOCAStateMDIChild

	'Wrapper for OCAStateMDIChild
	Function Load() As Desk.OCAStateMDIChild

End Interface
