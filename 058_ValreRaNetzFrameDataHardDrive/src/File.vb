#Region "Imports"
Imports ValreRa.NetzFrame.Syztem
#End Region

Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>File helpers. Given the caller location, a file name is localized to it.</summary>
    <Serializable()> _
    Public Class File
        Inherits ObjectZ

#Region "     Constructors"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal CallerLocation As String)
            MyBase.New(CallerLocation)
        End Sub

#End Region

#Region "     Methods"

        ''' <summary>The file name in the caller location.</summary>
        Public Function Localize(ByVal FileName As String) As String
            Return CallerLocation & FileName
        End Function

        ''' <summary>Check to see if file exists</summary>
        ''' <param name="Localize">True looks for the file name in the caller location.</param>
        Public Function [Exists](ByVal FileName As String, Optional ByVal Localize As Boolean = False) As Boolean
            Try
                If Localize Then FileName = Me.Localize(FileName)
                Return IO.File.Exists(FileName)
            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

        Public Function [Delete](ByVal FileName As String, Optional ByVal Localize As Boolean = False) As Boolean
            Try
                If Localize Then FileName = Me.Localize(FileName)
                IO.File.Delete(FileName)
                Return True
            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Copy a file; an existing destination is not overwritten.</summary>
        Public Function [Copy](ByVal SourceFileName As String, ByVal DestinationFileName As String) As Boolean
            Try
                IO.File.Copy(SourceFileName, DestinationFileName)
                Return True
            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

        Public Function [Move](ByVal SourceFileName As String, ByVal DestinationFileName As String) As Boolean
            Try
                IO.File.Move(SourceFileName, DestinationFileName)
                Return True
            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
