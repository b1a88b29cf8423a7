''' <summary>
''' Builds a registration key by encrypting a tagged string of the trimmed email and the machine
''' domain with the given key.
''' </summary>
<Serializable()> Public Class Register : Inherits Syztem.ObjectZ

#Region "Symmetric Key"

    Public Function MakeRegistrationKey(ByVal RegisteredEmailAddress As String, ByVal MachineDomainName As String, ByVal PrivateKey As String) As String
        Try
            Dim crypt2 As New ValreRa.NetzFrame.Security.Encryption.Symmetric.AlgorithmForText2
            ' Only the email is trimmed, so the plaintext is "REG#email:domain".
            Return crypt2.Encrypt("REG#" & RegisteredEmailAddress.Trim & ":" & MachineDomainName, PrivateKey)
        Catch ex As Exception
            ' If RaiseException returns, the function falls through and yields Nothing.
            Me.RaiseException(ex)
        End Try
    End Function

#End Region

End Class
