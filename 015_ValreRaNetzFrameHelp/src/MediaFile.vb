' Wraps an INI-style file that serves as a Media Desk locator. The constructor opens it for random
' access and records the caller location in the "$#Media_Desk#!" section. The properties then read
' and write keys of that section, plus a Media_File key under a section the caller chooses, and
' WriteToDisk saves the result. Media sets every property before calling WriteToDisk and then
' starts the file through PathFileName.
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive

Public Class MediaFile
    Inherits ObjectZ
#Region "Property Variables"

    Private mobjIni As InitZFile

#End Region 'Property Variables


#Region "Constructors"

    Public Sub New(ByVal CallerLocation As String, _
                   ByVal PathFileName As String)

        MyBase.New(CallerLocation)

        Try

            mobjIni = New InitZFile(PathFileName, False)

            mobjIni.Open(FileOpenMode.OpenRandomAccess)

            mobjIni.Str("$#Media_Desk#!", "Location") = CallerLocation

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

#End Region 'Constructors


#Region "Properties"


    Public ReadOnly Property PathFileName() As String

        Get
            Return mobjIni.FileOrPathFileName(False)
        End Get

    End Property

    ''' <summary>
    ''' Default property, so callers write obj(section) = name; the argument picks which section's
    ''' Media_File key is read or written.
    ''' </summary>
    Default Public Property Name(ByVal MediaSeries As String) As String

        Get
            Return mobjIni.Str(MediaSeries, "Media_File")
        End Get

        Set(ByVal Value As String)

            mobjIni.Str(MediaSeries, "Media_File") = Value

        End Set

    End Property


    Public Property Title() As String

        Get

            Return mobjIni.Str("$#Media_Desk#!", "Title", "-1")

        End Get

        Set(ByVal Value As String)

            mobjIni.Str("$#Media_Desk#!", "Title", "-1") = Value

        End Set

    End Property


    ''' <summary>
    ''' Reads back the Location key written by the constructor; no setter exists.
    ''' </summary>
    Public ReadOnly Property LocalLocation() As String

        Get

            Return mobjIni.Str("$#Media_Desk#!", "Location")

        End Get

    End Property


    Public Property RemoteDomainHost() As String

        Get

            Return mobjIni.Str("$#Media_Desk#!", "RemoteDomainHost")

        End Get

        Set(ByVal Value As String)

            mobjIni.Str("$#Media_Desk#!", "RemoteDomainHost") = Value

        End Set

    End Property


    Public Property ShowBackgroundImage() As Boolean

        Get

            Return mobjIni.Bool("$#Media_Desk#!", "ShowBackGroundImage")

        End Get

        Set(ByVal Value As Boolean)

            mobjIni.Bool("$#Media_Desk#!", "ShowBackGroundImage") = Value

        End Set

    End Property

#End Region 'Properties


#Region "Methods"

    ''' <summary>
    ''' Errors while saving are raised through RaiseException rather than thrown to the caller.
    ''' </summary>
    Public Sub WriteToDisk()

        Try

            mobjIni.WriteToDisk()

        Catch ex As Exception
            RaiseException(ex)

        End Try

    End Sub

#End Region 'Methods

End Class
