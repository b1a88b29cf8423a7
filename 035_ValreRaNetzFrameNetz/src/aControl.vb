Imports System.Windows.Forms

''' <summary>
''' Control is the Windows Forms base type, so any control subclass can be returned.
''' </summary>
Public Interface aControl

	'Wrapper for Control
	Function Load() As Control

End Interface
