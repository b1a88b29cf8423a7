' Under the nightly build condition, this class exposes a settings file, handled by InitZFile,
' through the WebzDeskConfig interface. Its members are private explicit implementations, so
' callers reach them only through the interface. The assembly's Type, DomainHost, Name and
' Interface settings live under the "Assembly" section, where "-1" marks a missing value. Every
' member catches its exceptions and passes them to RaiseException.
#If Config <= Nightly Then 'Stage: Nightly

Imports System.Management

Namespace ValreRa.NetzFrame.Data.HardDrive

    <Serializable()> _
    Public Class WebzDeskInitZFile : Inherits InitZFile : Implements WebzDeskConfig

        '[ Constructors ]
        Public Sub New(ByVal FileOrPathFileName As String)
            MyBase.New(FileOrPathFileName, False)
        End Sub

        '[ WebzDeskConfig ]
        Private Sub WebzDeskConfig_Open(ByVal aFileOpenMode As FileOpenMode) Implements WebzDeskConfig.Open
            Try : MyBase.Open(aFileOpenMode) : Catch ex As Exception : RaiseException(ex) : End Try
        End Sub
        Private Property WebzDeskConfig_FileOrPathFileName() As String Implements WebzDeskConfig.FileOrPathFileName
            Get
                Return FileOrPathFileName(False)
            End Get
            Set(ByVal value As String)
                FileOrPathFileName(False) = value
            End Set
        End Property
        Private Function WebzDeskConfig_WriteToDisk(ByVal Location As String) As Boolean Implements WebzDeskConfig.WriteToDisk
            ' If RaiseException returns rather than throws, control falls off the end of the
            ' function and the Boolean result is False.
            Try : Return WriteToDisk(Location) : Catch ex As Exception : RaiseException(ex) : End Try
        End Function
        Private Function WebzDeskConfig_WriteToDisk() As Boolean Implements WebzDeskConfig.WriteToDisk
            Try
                ' The no-argument write needs a stored file name, so a missing one is turned into
                ' an exception before WriteToDisk is tried.
                If (FileOrPathFileName(False) Is Nothing) Then
                    Throw New Exception("FileOrPathFileName is nothing.")
                End If
                Return WriteToDisk()
            Catch ex As Exception
                ' As in the overload above, the result is False when RaiseException returns
                ' normally.
                RaiseException(ex)
            End Try
        End Function
        ''' <summary>
        ''' True when the file names the assembly's type, host and name.
        ''' </summary>
        Private Function WebzDeskConfig_DataNotBlank() As Boolean Implements WebzDeskConfig.DataNotBlank
            ' A setting that is absent reads back as "-1". For example, if Type is "Web" but
            ' DomainHost is "-1", the result is False. Interface is not checked here.
            Return Type <> "-1" AndAlso DomainHost <> "-1" AndAlso Name <> "-1"
        End Function
        Private Property Type() As String Implements WebzDeskConfig.Type
            Get
                ' The third argument, "-1", is the value DataNotBlank treats as missing.
                Try : Return Str("Assembly", "Type", "-1") : Catch ex As Exception : RaiseException(ex) : End Try
            End Get
            Set(ByVal value As String)
                Try : Str("Assembly", "Type", "-1") = value : Catch ex As Exception : RaiseException(ex) : End Try
            End Set
        End Property
        Private Property DomainHost() As String Implements WebzDeskConfig.DomainHost
            Get
                Try : Return Str("Assembly", "DomainHost", "-1") : Catch ex As Exception : RaiseException(ex) : End Try
            End Get
            Set(ByVal value As String)
                Try : Str("Assembly", "DomainHost", "-1") = value : Catch ex As Exception : RaiseException(ex) : End Try
            End Set
        End Property
        Private Property Name() As String Implements WebzDeskConfig.Name
            Get
                Try : Return Str("Assembly", "Name", "-1") : Catch ex As Exception : RaiseException(ex) : End Try
            End Get
            Set(ByVal value As String)
                Try : Str("Assembly", "Name", "-1") = value : Catch ex As Exception : RaiseException(ex) : End Try
            End Set
        End Property
        ''' <summary>
        ''' Interface stays an Integer with -1 as its default. If RaiseException returns, the getter
        ''' yields 0, not -1.
        ''' </summary>
        Private Property [Interface]() As Integer Implements WebzDeskConfig.Interface
            Get
                Try : Return Int("Assembly", "Interface", -1) : Catch ex As Exception : RaiseException(ex) : End Try
            End Get
            Set(ByVal value As Integer)
                Try : Int("Assembly", "Interface", -1) = value : Catch ex As Exception : RaiseException(ex) : End Try
            End Set
        End Property

    End Class

End Namespace

#End If
