' Builds a Media Desk locator file for one help topic and launches it to play a help video.
' Configure must run first: it stores a file-name template with a placeholder segment, plus the
' remote host and the background flag. ShowMedia then puts the help ID into the template, derives
' the media file name, fills a new MediaFile with these values, writes it to disk and starts it.
' The current MediaFile is held in a WithEvents field, so its Exception and Message events are
' passed on through this object's own raise methods.
Imports ValreRa.NetzFrame.Syztem

Partial Public Class Media
    Inherits ObjectZ
    Implements Show, Setup


#Region " Defaults "

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever MediaFile ShowMedia
    ''' assigned last; each call replaces the previous instance.
    ''' </summary>
    Private WithEvents mobjMediaDeskFile As MediaFile
    Private mstruMediaInfo As MediaInfo
    Private mstrMediaDeskFileName As String
    ''' <summary>
    ''' Section name under which the media file name is stored in the locator file.
    ''' </summary>
    Private Const MediaSeries As String = "NetzFrame_Help"

#End Region 'Defaults


#Region " Property Variables "

    Private menuGo As Route
#End Region 'Property Variables


#Region " Constructors "

    Public Sub New(ByVal CallerLocation As String)
        MyBase.New(CallerLocation)
    End Sub

#End Region 'Constructors


#Region " Methods "

    ''' <summary>
    ''' Replaces the next-to-last dot-separated part of the template with the help ID. Example:
    ''' Configure("Prod", "Dev", ...) stores "Prod.Dev.Help.INSERT?ID#.dzrl", and HelpID 42 yields
    ''' "Prod.Dev.Help.42.dzrl". Dots inside ProductName do not matter, because only the last two
    ''' parts are examined. On any failure, including a template left Nothing because Configure
    ''' never ran, the exception is raised and Nothing is returned.
    ''' </summary>
    Private Function ChangeMediaDeskFileName(ByVal HelpID As Short) As String

        Try

            Dim astrParts As String() = _
                mstrMediaDeskFileName.Split(New Char() {"."c})

            If astrParts(astrParts.Length - 1) = "dzrl" Then

                astrParts(astrParts.Length - 2) = HelpID.ToString()

                Dim objFileName As New Text.StringBuilder()

                For Each Part As String In astrParts
                    objFileName.Append(Part & ".")
                Next

                ' Each part was appended with a trailing dot, so trimming removes the extra dot
                ' after "dzrl".
                Return objFileName.ToString.Trim("."c)

            Else
                Throw New Exception("Media Desk file name format error.")
            End If

        Catch ex As Exception
            RaiseException(ex)

        End Try

        Return Nothing

    End Function

    Public ReadOnly Property MediaDeskFile() As MediaFile

        Get
            Return mobjMediaDeskFile

        End Get

    End Property

#End Region 'Methods

#Region " Setup Interface Methods "

    ''' <summary>
    ''' Private, so callers can reach it only through a Setup reference.
    ''' </summary>
    Private Sub Configure( _
        ByVal ProductName As String, _
        ByVal DeviceName As String, _
        ByVal RemoteDomainHost As String, _
        Optional ByVal ShowBackGroundImage As Boolean = True _
        ) Implements Setup.Configure

        Try

            mstrMediaDeskFileName = ProductName & "." & _
                                    DeviceName & ".Help." & _
                                    "INSERT?ID#" & ".dzrl"

            mstruMediaInfo.RemoteDomainHost = RemoteDomainHost
            mstruMediaInfo.ShowBackgroundInfo = ShowBackGroundImage

            menuGo = Route.Replace

        Catch ex As Exception
            RaiseException(ex)

        End Try

    End Sub

#End Region 'Setup Interface Methods

#Region " Show Interface Methods "

    ''' <summary>
    ''' Writes the topic's Media Desk resource locator (.dzrl) beside the caller, naming the
    ''' topic's media file on the remote host, and opens it with the program that .dzrl files are
    ''' associated with (Media Desk).
    ''' </summary>
    Private Sub ShowMedia( _
        ByVal HelpID As Short, _
        ByVal HelpTitle As String, _
        Optional ByVal FileSuffix As String = ".wmv" _
        ) Implements Show.Media

        Try

            Dim strMediaDeskFileName As String = ChangeMediaDeskFileName(HelpID)
            ' A Nothing name means the failure was already raised, so nothing is written or
            ' started.
            If strMediaDeskFileName Is Nothing Then Exit Sub

            ' Drops the .dzrl extension and adds the suffix, e.g. "Prod.Dev.Help.42.wmv" with the
            ' default ".wmv".
            mstruMediaInfo.FileName = strMediaDeskFileName.Substring(0, strMediaDeskFileName.Length - ".dzrl".Length) & FileSuffix
            ' The locator path is CallerLocation followed directly by the name, with no separator
            ' added, so CallerLocation should already end with one.
            mobjMediaDeskFile = New MediaFile(CallerLocation, CallerLocation & strMediaDeskFileName)
            mobjMediaDeskFile(MediaSeries) = mstruMediaInfo.FileName
            mobjMediaDeskFile.Title = HelpTitle
            mobjMediaDeskFile.RemoteDomainHost = mstruMediaInfo.RemoteDomainHost
            mobjMediaDeskFile.ShowBackgroundImage = mstruMediaInfo.ShowBackgroundInfo
            mobjMediaDeskFile.WriteToDisk()

            System.Diagnostics.Process.Start(mobjMediaDeskFile.PathFileName)

        Catch ex As Exception
            RaiseException(ex)

        End Try

    End Sub

#End Region 'Show Interface Methods


#Region " Events "

    Private Sub mobjMediaDeskFile_Exception( _
        ByVal Ex As System.Exception _
        ) Handles mobjMediaDeskFile.Exception

        RaiseException(Ex)

    End Sub

    Private Sub mobjMediaDeskFile_Message( _
        ByVal What As String _
        ) Handles mobjMediaDeskFile.Message

        RaiseMessage(What)

    End Sub

#End Region 'Events

    Private Enum Route
        Null = 0
        Replace = 1
        Change = 2
    End Enum

    Public Interface Setup

        Sub Configure( _
            ByVal ProductName As String, _
            ByVal DeviceName As String, _
            ByVal RemoteDomainHost As String, _
            Optional ByVal ShowBackGroundImage As Boolean = True _
        )

    End Interface

    Public Interface Show

        Sub Media( _
            ByVal HelpID As Short, _
            ByVal HelpTitle As String, _
            Optional ByVal FileSuffix As String = ".wmv" _
        )

    End Interface
End Class
