Imports System.Windows.Forms

''' <summary>
''' Load may hand back an OCAMDIChild subclass, but it is declared as OCAMDIChild.
''' </summary>
Public Interface aOCAMDIChild

	'Wrapper for OCAMDIChild
	Function Load() As Desk.OCAMDIChild

End Interface
