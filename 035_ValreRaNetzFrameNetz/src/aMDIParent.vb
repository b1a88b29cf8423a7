Imports System.Windows.Forms

''' <summary>
''' Implementers must declare Desk.MDIParent itself as the return type.
''' </summary>
Public Interface aMDIParent

	'Wrapper for MDIParent
	Function Load() As Desk.MDIParent

End Interface
