Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Desk

''' <summary>
''' SDIForm is found through the Desk import above rather than a qualified name.
''' </summary>
Public Interface aSDIForm

	'Wrapper for SDIForm
	Function Load() As SDIForm

End Interface
