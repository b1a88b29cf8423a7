' Creates IIS virtual directories for the web service and the FTP service on the local machine
' through ADSI, using a Folder helper to make sure the physical folder exists first. Both creation
' methods follow the same path: ensure the folder, add a child under site 1's root, set its
' properties, and commit. Every event the Folder helper raises is relayed through this object's
' own raise methods. A failure raises a fixed exception message and returns False.
Option Explicit On
Option Strict On
Imports ValreRa.NetzFrame.Data.HardDrive
Imports System
Imports System.IO
Imports System.DirectoryServices

<Serializable()> Public Class Virtual_Directory : Inherits ValreRa.NetzFrame.Syztem.ObjectZ
    ''' <summary>
    ''' WithEvents is required for the Handles clauses below to bind. The instance is created once
    ''' in the constructor and shared by both creation methods.
    ''' </summary>
    Private WithEvents mobjFolder As Folder
#Region "Status Events"
#End Region
    Public Sub New()
        MyBase.New()
        Try
            mobjFolder = New Folder()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    Public Function CreateWeb(ByVal VirtualDirectoryName As String, ByVal FolderPath As String) As Boolean
        Try
            ' Creating the folder before the metabase entry means the committed Path already
            ' points at an existing directory.
            If Not mobjFolder.Exists(FolderPath) Then mobjFolder.Create(FolderPath)
            ' Site 1's root on LocalHost is the only target. Using blocks dispose both entries
            ' even on the early Return True.
            Using objDirEntry As DirectoryEntry = New DirectoryEntry("IIS://LocalHost/W3svc/1/root")
                Using objNewVDir As DirectoryEntry = objDirEntry.Children.Add(VirtualDirectoryName, "IIsWebVirtualDir")
                    ' Indexing with (0) overwrites the first value of each property.
                    objNewVDir.Properties("Path")(0) = FolderPath
                    objNewVDir.Properties("AccessFlags")(0) = "513"
                    objNewVDir.Properties("AccessWrite")(0) = "False"
                    ' Nothing is persisted until CommitChanges. Any exception up to here skips the
                    ' success message and falls to the Catch.
                    objNewVDir.CommitChanges()
                    RaiseMessage("Virtual Directory Created.")
                    Return True
                End Using
            End Using
        Catch Ex As Exception
            ' Callers get only this fixed text with the General type; the caught exception's
            ' details are not passed along.
            RaiseException("Web Virutal Directory Creation Failed.", ValreRa.NetzFrame.Syztem.ExceptionType.General)
            Return False
        End Try
    End Function
    Public Function CreateFTP(ByVal VirtualDirectoryName As String, ByVal FolderPath As String) As Boolean
        Try
            ' Same sequence as CreateWeb, except for the FTP service path, the FTP object class
            ' and AccessWrite set to "True".
            If Not mobjFolder.Exists(FolderPath) Then mobjFolder.Create(FolderPath)
            Using objDirEntry As DirectoryEntry = New DirectoryEntry("IIS://localhost/MSFTPSVC/1/Root")
                Using objNewVDir As DirectoryEntry = objDirEntry.Children.Add(VirtualDirectoryName, "IIsFtpVirtualDir")
                    objNewVDir.Properties("Path")(0) = FolderPath
                    objNewVDir.Properties("AccessFlags")(0) = "513"
                    objNewVDir.Properties("AccessWrite")(0) = "True"
                    objNewVDir.CommitChanges()
                    RaiseMessage("Virtual Directory Created.")
                    Return True
                End Using
            End Using
        Catch Ex As Exception
            RaiseException("FTP Virutal Directory Creation Failed.", ValreRa.NetzFrame.Syztem.ExceptionType.General)
            Return False
        End Try
    End Function
#Region " Events"
    ''' <summary>
    ''' Each handler forwards a Folder event to the matching base overload, so subscribers to this
    ''' class also see folder-level messages and errors.
    ''' </summary>
    Private Sub mobjFolder_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjFolder.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjFolder_Message(ByVal What As String) Handles mobjFolder.Message
        RaiseMessage(What)
    End Sub
    Private Sub mobjFolder_Exception(ByVal Ex As System.Exception) Handles mobjFolder.Exception
        RaiseException(Ex)
    End Sub
    Private Sub mobjFolder_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjFolder.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub
    Private Sub mobjFolder_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjFolder.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub
    Private Sub mobjFolder_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjFolder.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub
    Private Sub mobjFolder_Message2(ByVal What As String, ByVal What2 As String) Handles mobjFolder.Message2
        RaiseMessage(What, What2)
    End Sub
    Private Sub mobjFolder_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjFolder.Message3
        RaiseMessage(What, What2, What3)
    End Sub
#End Region
End Class
