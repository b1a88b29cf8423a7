Option Strict On
Option Explicit On 

Imports ValreRa.NetzFrame.Syztem

Namespace LanraTra.FilezWriter.Desk
    <Serializable()> Public Class MessageCatcher
        Inherits ObjectZ

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub Listen(ByVal Ex As Exception)
            Dim s As String = Ex.Message

            If InStr(s, "Specified key is not a valid size for this algorithm", CompareMethod.Binary) > 0 Then
                MyBase.RaiseException( _
                "Specified private key is not a valid size for this algorithm." & vbCrLf & _
                "Requires 8 character minimum length.", ExceptionType.UserMessage)
            Else
                MyBase.RaiseException(Ex)
            End If
        End Sub
    End Class
End Namespace
