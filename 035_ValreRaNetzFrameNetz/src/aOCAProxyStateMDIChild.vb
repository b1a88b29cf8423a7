' Declares a single Load member whose implementers must return a Desk.OCAProxyStateMDIChild.
Imports System.Windows.Forms

Public Interface aOCAProxyStateMDIChild

	'Wrapper for OCAProxyStateMDIChild
	Function Load() As Desk.OCAProxyStateMDIChild

End Interface
