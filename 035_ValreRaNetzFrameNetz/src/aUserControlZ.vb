Imports System.Windows.Forms

''' <summary>
''' Controls0 is nested under Desk, and both resolve through the enclosing namespaces.
''' </summary>
Public Interface aUserControlZ

	'Wrapper for UserControlZ
	Function Load() As Desk.Controls0.UserControlZ

End Interface
