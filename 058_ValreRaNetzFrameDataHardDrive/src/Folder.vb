#Region "Imports"
Imports ValreRa.NetzFrame.Syztem
#End Region

Namespace ValreRa.NetzFrame.Data.HardDrive

    <Serializable()> _
    Public Class Folder
        Inherits ObjectZ

#Region "     Private"
#End Region

#Region "     Properties"

        ''' <summary>Return Current working Folder</summary>
        ''' <value>return String</value>
        ''' <returns>Return String</returns>
        Public ReadOnly Property Current() As String
            Get
                Try
                    ' Environment.CurrentDirectory is shared by the whole process, so relative
                    ' paths given to the methods below resolve against it.
                    Return System.Environment.CurrentDirectory
                Catch ex As Exception
                    ' If RaiseException returns normally, the getter ends without a Return and
                    ' yields Nothing.
                    RaiseException(ex)
                End Try

            End Get
        End Property

#End Region

#Region "     Methods"

        ''' <summary>Check to see if folder exists </summary>
        ''' <param name="FolderPath">folder path</param> 
        ''' <returns>return Boolean value representing true or false according to fact</returns>
        Public Function [Exists](ByVal FolderPath As String) As Boolean
            Try
                Dim returnDirectory As New System.IO.DirectoryInfo(FolderPath)
                ' Exists is False for a missing path and also when the path names a file.
                Return returnDirectory.Exists

            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Create a new folder responselly</summary>
        ''' <param name="FolderPath">folder path</param> 
        ''' <returns>return Boolean value representing true or false according to fact</returns> 
        Public Function [Create](ByVal FolderPath As String) As Boolean
            Try
                Dim returnDirectory As New System.IO.DirectoryInfo(FolderPath)
                ' Create also makes missing parent folders and does nothing if the folder exists,
                ' so True is returned then too.
                returnDirectory.Create()
                Return True
            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Delete a folder and its contents</summary>
        ''' <param name="FolderPath">folder path</param> 
        ''' <returns>return Boolean value representing true or false according to fact</returns>        
        Public Function [Delete](ByVal FolderPath As String) As Boolean
            Try
                Dim returnDirectory As New System.IO.DirectoryInfo(FolderPath)
                ' True removes all files and subfolders; a missing folder throws and returns
                ' False.
                returnDirectory.Delete(True)
                Return True
            Catch ex As Exception
                RaiseException(ex)
                Return False
            End Try
        End Function

#End Region

#Region "     Events"
#End Region

    End Class

End Namespace
