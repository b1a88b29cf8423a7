' A string collection whose entries are comma-separated lists, where Find returns the first whole
' entry with a field exactly equal to the given text, raises NotFound when none matches, and
' passes any exception to Xception.Handler.
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class [Base]
    Inherits StringCollection

#Region " Event Definitions "
    Public Event NotFound()
#End Region

#Region " Class Member Declarations "
    Private mstrHeader As String
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Public Properties "
    Public Property Header() As String
        Get
            Return mstrHeader
        End Get
        Set(ByVal Value As String)
            mstrHeader = Value
        End Set
    End Property
#End Region

#Region " Public Methods "
    Public Function Find(ByVal Text As String) As String
        Try
            Dim strBuffer As String
            Dim strItem As String
            Dim strItems() As String
            For Each strBuffer In Me
                ' Split does no trimming, so entry "x, y" yields " y" and searching "y" misses it;
                ' Equals is also case-sensitive.
                strItems = strBuffer.Split(New Char() {","c})
                For Each strItem In strItems
                    If strItem.Equals(Text) Then
                        Return strBuffer
                    End If
                Next
            Next
            ' Reached only when nothing matched; the function then returns Nothing, as it also
            ' does after a handled exception.
            RaiseEvent NotFound()
        Catch e As Exception
            RaiseException(e)
        End Try
    End Function
#End Region

#Region " Protected Methods "
    Protected Sub RaiseException(ByVal ex As Exception)
        Xception.Handler(ex)
    End Sub
#End Region

End Class
