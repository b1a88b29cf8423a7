' Turns error messages into either an install prompt or a passed-on exception. Each Listen
' overload first asks Handled whether the text contains one of two known shell error phrases that
' mean Media Desk cannot be started. On a match, Handled raises an Information-level HTML message
' linking to the installer location given at construction. Otherwise the error goes on to
' RaiseException.
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Desk
<Serializable()> Friend Class MessageCatcher
    Inherits ObjectZ

#Region " Private Variables "

    ''' <summary>
    ''' Installer location placed in the href of the install link; set once by the constructor and
    ''' read only by Handled.
    ''' </summary>
    Private mstrMediaDeskInstallerFileLocation As String
    ''' <summary>
    ''' Double-quote character used to wrap the href value, e.g. a location of setup.exe yields
    ''' &lt;a href="setup.exe"&gt;.
    ''' </summary>
    Private Q As Char

#End Region

#Region " Public Variables "
#End Region

#Region " Public Functions "

    Sub New(ByVal CallerAssemblyLocation As String, ByVal MediaDeskInstallerFileLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            'Set the Two Constant Variables
            Me.mstrMediaDeskInstallerFileLocation = MediaDeskInstallerFileLocation
            Me.Q = """"c
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the caller's ExceptionType through unchanged when the message is not one of the known
    ''' install errors.
    ''' </summary>
    Public Sub Listen(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType)
        Try
            If Me.Handled(ErrorMessage) = False Then RaiseException(ErrorMessage, ExceptionType)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-raises the original exception object, keeping its type and stack, when its Message is not
    ''' a known install error.
    ''' </summary>
    Public Sub Listen(ByVal Ex As Exception)
        Try
            If Me.Handled(Ex.Message) = False Then RaiseException(Ex)
        Catch Exception As Exception
            RaiseException(Exception)
        End Try
    End Sub

    Public Sub Listen(ByVal ErrorMessage As String)
        Try
            ' The new Exception is caught at once by the Catch below, which hands it to
            ' RaiseException, so an unmatched message ends up there like the other overloads.
            If Me.Handled(ErrorMessage) = False Then Throw New Exception(ErrorMessage)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public Function Handled(ByVal ErrorMessage As String) As Boolean
        Try
            ' Line breaks become spaces so a phrase split across a CRLF still matches; a Nothing
            ' message fails here and goes to the Catch, which returns False.
            ErrorMessage = ErrorMessage.Replace(Chr(13) & Chr(10), " ")
            'Check for error Strings
            If InStr(ErrorMessage, "No application is associated with the specified file for this operation") > 0 Then
                'Media Desk is not installed
                Me.RaiseException("<html>Please install <a href=" & Me.Q & Me.mstrMediaDeskInstallerFileLocation & Me.Q & ">Media Desk</a>.</html>", ExceptionType.Information)
                ' True tells the Listen overloads that the install prompt has already been raised,
                ' so they raise nothing more.
                Return True
            ElseIf InStr(ErrorMessage, "is not recognized as an internal or external command") > 0 Then
                'Media Desk is not installed
                Me.RaiseException("<html>Please install <a href=" & Me.Q & Me.mstrMediaDeskInstallerFileLocation & Me.Q & ">Media Desk</a>.</html>", ExceptionType.Information)
                Return True
            End If
            ' Any other text is left for the caller to report.
            Return False
        Catch Ex As Exception
            RaiseException(Ex)
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace
