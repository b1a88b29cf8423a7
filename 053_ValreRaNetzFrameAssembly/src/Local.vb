Imports System.Reflection
Imports System.IO


Public Class Local

    Public Shared ReadOnly Property Location() As String
        Get
            Dim outVal As String
            Try
                Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
                ' CodeBase is a URI; stripping "file:\" (file: on Mono) leaves a plain folder path.
                outVal = path.Replace("file:\", "").Replace("file:", "") & "\"

            Catch ex As Exception

                ' Any failure returns this text instead of a path.
                outVal = "Error..."
            End Try
            Return outVal
        End Get
    End Property

End Class
