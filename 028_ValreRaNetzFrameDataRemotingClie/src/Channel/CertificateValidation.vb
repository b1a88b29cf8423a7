Imports System.Net
Imports System.Security.Cryptography.X509Certificates

Namespace Global.ValreRa.NetzFrame.Data.Remoting.Channel

    ''' <summary>
    ''' The certificate policy of the web service channel: a server certificate with a problem is
    ''' accepted only when OverRideValidationResult is set, and the problem is raised as a message.
    ''' </summary>
    <Serializable()> Friend Class CertificateValidation
        Inherits Syztem.ObjectZ
        Implements ICertificatePolicy

        Public OverRideValidationResult As Boolean

        Public Function CheckValidationResult(ByVal ServicePoint As ServicePoint, ByVal Certificate As X509Certificate, ByVal Request As WebRequest, ByVal CertificateProblem As Integer) As Boolean Implements ICertificatePolicy.CheckValidationResult
            Try
                If CertificateProblem = 0 Then Return True
                RaiseMessage("Server certificate problem " & CertificateProblem.ToString & " for " & Request.RequestUri.ToString)
                Return OverRideValidationResult
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Function

    End Class

End Namespace
