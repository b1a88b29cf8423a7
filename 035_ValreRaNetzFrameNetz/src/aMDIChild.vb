Imports System.Windows.Forms

''' <summary>
''' Load may return a subclass instance, but the declared type stays Desk.MDIChild.
''' </summary>
Public Interface aMDIChild

	'Wrapper for MDIChild
	Function Load() As Desk.MDIChild

End Interface
