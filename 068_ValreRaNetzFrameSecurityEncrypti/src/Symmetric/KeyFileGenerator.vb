Namespace Symmetric

    ''' <summary>
    ''' The KeyFileGenerator module as an object: each message it logs is raised as the Message
    ''' event, and its errors as the Exception event.
    ''' </summary>
    <Serializable()> _
    Public Class KeyFileGenerator
        Inherits Syztem.ObjectZ

        Public Sub Create(ByVal algorithmType As AlgorithmType, ByVal keyLength As Short, ByVal outputFileName As String)
            Try
                Dim intFirst As Integer = Encryption.KeyFileGenerator.Messages.Count
                Encryption.KeyFileGenerator.Create(algorithmType, keyLength, outputFileName)
                For intX As Integer = intFirst To Encryption.KeyFileGenerator.Messages.Count - 1
                    RaiseMessage(Encryption.KeyFileGenerator.Messages(intX))
                Next
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub

    End Class

End Namespace
