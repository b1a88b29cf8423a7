' Declares a single Load member whose implementers must return a Desk.OCAProxyDocStateMDIChild.
Imports System.Windows.Forms

Public Interface aOCAProxyDocStateMDIChild

	'Wrapper for OCAProxyDocStateMDIChild
	Function Load() As Desk.OCAProxyDocStateMDIChild

End Interface
