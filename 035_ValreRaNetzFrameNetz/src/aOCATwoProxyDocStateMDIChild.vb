' Declares a single Load member whose implementers must return a Desk.OCATwoProxyDocStateMDIChild.
Imports System.Windows.Forms

Public Interface aOCATwoProxyDocStateMDIChild

	'Wrapper for OCATwoProxyDocStateMDIChild
	Function Load() As Desk.OCATwoProxyDocStateMDIChild

End Interface
