Imports System
Imports ValreRa.AlbeMex.Admin
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Com

''' <summary>
''' AlbeMex Stub for Server Manager
''' </summary>
Public NotInheritable Class Stub : Inherits Server.Base
	Implements ValreRa.AlbeMex.Admin.[Interface].WWD_SSLServer_Administration

	''' <summary>
	''' Returns True to indicate that this WorldWide Server can be connected to remote Servers.
	''' </summary>
	Public Overrides ReadOnly Property CanConnect() As Boolean Implements ValreRa.AlbeMex.Admin.[Interface].WWD_SSLServer_Administration.CanConnect
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Enables or disables remote access to the server:
	''' Enables by entering Key 32766 and disables with any other number.
	''' </summary>
	Public Overrides Function [Enable](Port As Short) As BoolMessage Implements ValreRa.AlbeMex.Admin.[Interface].WWD_SSLServer_Administration.Enable
		Dim result As New BoolMessage

		Try
			' Only this exact value enables access. Every other Short, negative ones included,
			' disables it.
			If Port = 32766 Then
				MyBase.Enabled = True
				Message = "OK"
			Else
				MyBase.Enabled = False
				Message = "No"
			End If

			' Succeeded mirrors the new Enabled state, so a call that disables access reports
			' False even when nothing failed.
			result.Succeeded = MyBase.Enabled
			result.Message = Message

		Catch wrror As Exception
			Me.RaiseException(wrror)
		End Try

		Return result
	End Function

	''' <summary>
	''' Returns whether or not the current Server can be accessed by other Servers.
	''' </summary>
	Private ReadOnly Property WWD_SSLServer_Administration_Enabled() As BoolMessage Implements ValreRa.AlbeMex.Admin.[Interface].WWD_SSLServer_Administration.Enabled
		Get
			Dim result As New BoolMessage

			Try

				result.Succeeded = MyBase.Enabled
				' Message holds whatever was last stored, such as "OK" or "No" from Enable,
				' not text produced by this read.
				result.Message = Message

			Catch wrror As Exception
				Me.RaiseException(wrror)
			End Try

			Return result
		End Get
	End Property

End Class
