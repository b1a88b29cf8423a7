Namespace Symmetric

    ''' <summary>
    ''' The AlgorithmForText module as an object: its errors are raised as the Exception event.
    ''' </summary>
    <Serializable()> _
    Public Class AlgorithmForText
        Inherits Syztem.ObjectZ

        ''' <summary>
        ''' privateKey goes on as given, Nothing when the caller leaves it out.
        ''' </summary>
        Public Function Encrypt(ByVal theText As String, Optional ByVal privateKey As String = Nothing) As String
            Try
                Return Encryption.AlgorithmForText.Encrypt(theText, privateKey)
            Catch Ex As Exception
                ' The error is raised as the Exception event and not thrown on, so the function
                ' reaches End Function and returns Nothing.
                RaiseException(Ex)
            End Try
        End Function

        Public Function Decrypt(ByVal theText As String, Optional ByVal privateKey As String = Nothing) As String
            Try
                Return Encryption.AlgorithmForText.Decrypt(theText, privateKey)
            Catch Ex As Exception
                ' As in Encrypt, a failure yields Nothing after the Exception event.
                RaiseException(Ex)
            End Try
        End Function

    End Class

    <Serializable()> _
    Public Class AlgorithmForText2
        Inherits AlgorithmForText
    End Class

End Namespace
