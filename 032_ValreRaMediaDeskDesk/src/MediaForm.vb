' Plays the media files listed in a document's media series inside an MDI child form. When the
' base form raises SetDoc, the handler reads settings from the $#Media_Desk#! section and hands
' each series to PlayMediaSeries. PlayMediaSeries resolves each element to a file name and chooses
' a local or remote source. Play and PlayRemoteFile both ask WhatType to classify the file, then
' start audio or video in the embedded media browser. Errors at each step go through
' RaiseException instead of propagating, and the browser's messages and exceptions are passed on
' to the form's own reporting.
Option Strict On
Option Explicit On

Imports ValreRa.MediaDesk
Imports ValreRa.NetzFrame.Assembly
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls2
Imports ValreRa.NetzFrame.Syztem
Imports System.Windows.Forms
Imports System.Drawing


Partial Public Class MediaForm
  Inherits OCADocStateMDIChild

#Region " Initialize Section "


  ''' <summary>
  ''' Holds the series chosen at construction; while it stays Nothing, SetDoc plays every series in
  ''' the document instead of just one.
  ''' </summary>
  Dim mstrMediaSeriesName As String

  Public Sub New()
    MyBase.New(Local.Location)

    Me.InitializeComponent()

  End Sub

  Public Sub New(ByVal CallerAssemblyLocation As String, ByVal PathFileName As String)
    MyBase.New(CallerAssemblyLocation, PathFileName)

    Try
      Me.InitializeComponent()
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try

  End Sub

  Public Sub New(ByVal CallerAssemblyLocation As String, ByVal PathFileName As String, ByVal MediaSeriesName As String)
    MyBase.New(CallerAssemblyLocation, PathFileName)

    Try
      Me.InitializeComponent()

      mstrMediaSeriesName = MediaSeriesName

    Catch lException As Exception
      Me.RaiseException(lException)
    End Try

  End Sub

  ''' <summary>
  ''' Runs on the base SetDoc event, so Doc is available here, which it is not in the constructors.
  ''' A Title setting is appended to the caption after a space. The settings section itself is left
  ''' out of the series played.
  ''' </summary>
  Private Sub MediaForm_SetDoc() Handles MyBase.SetDoc
    Try
      ' Text
      If Me.Doc.Str("$#Media_Desk#!", "Title", "-1") <> "-1" Then
        Me.Text = Me.Text & " " & Me.Doc.Str("$#Media_Desk#!", "Title", "-1")
      End If

      If mstrMediaSeriesName Is Nothing Then
        Dim lstrPs() As String = Library.MediaSeriesList(Me.Doc.SectionList)
        Dim lstrP As String
        For Each lstrP In lstrPs
          If lstrP <> "$#Media_Desk#!" Then
            PlayMediaSeries(lstrP)
          End If
        Next
      Else
        PlayMediaSeries(mstrMediaSeriesName)
      End If

    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Sub

  Private Sub PlayMediaSeries(ByVal MediaSeries As String)
    Try
      Dim lstrElementKeys() As String = Me.Doc.ElementList(MediaSeries)
      ' Location is joined to the file name with no separator added, so a Location of C:\Media\
      ' with a.mp3 gives C:\Media\a.mp3. A file not found there, or any file when Location is
      ' unset, goes to PlayRemoteFile.
      Dim lstrLocation As String = Me.Doc.Str("$#Media_Desk#!", "Location", "-1")
      Dim lstrMediaFileName As String
      Dim lstrElementKey As String
      For Each lstrElementKey In lstrElementKeys
        lstrMediaFileName = Me.Doc.Str(MediaSeries.Trim, lstrElementKey.Trim, "-1")
        ' A series saved by PublishForm is keyed by the media file: "a.mp3=Normal;Network".
        If InStr(lstrMediaFileName, ";") > 0 Then lstrMediaFileName = lstrElementKey.Trim
        If lstrMediaFileName = "-1" Then
          Me.RaiseException("Media File Name is missing.", ExceptionType.Info)
        End If
        If lstrLocation <> "-1" Then
          Dim lstrMediaFile As String = lstrLocation & lstrMediaFileName
          If System.IO.File.Exists(lstrMediaFile) Then
            Play(lstrMediaFile)
          Else
            PlayRemoteFile(lstrMediaFileName)
          End If
        Else
          PlayRemoteFile(lstrMediaFileName)
        End If
      Next
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Sub

  Private Sub PlayRemoteFile(ByVal MediaFile As String)
    Try
      Dim lstrRemoteDomainHost As String = Me.Doc.Str("$#Media_Desk#!", "RemoteDomainHost", "-1")
      If lstrRemoteDomainHost = "-1" Then
        Me.RaiseException("Remote File Domain Host is missing.", ExceptionType.Info)
      End If
      Dim lblnShowBackGroundImage As Boolean = Me.Doc.Bool("$#Media_Desk#!", "ShowBackGroundImage", False)
      If lstrRemoteDomainHost <> "-1" Then
        MediaFile = "http://" & lstrRemoteDomainHost & "/" & MediaFile
        Select Case WhatType(MediaFile)
          Case MediaType.Audio
            MediaBrowserWithControls1.MediaBrowser.PlaySound("Audio.jpg", MediaFile, 1, lblnShowBackGroundImage)
          Case MediaType.Video
            ' Video maximizes the form before playback starts, while audio plays with Audio.jpg as
            ' its image. When the host is unset, only the Info message is raised and nothing
            ' plays.
            Me.WindowState = FormWindowState.Maximized
            MediaBrowserWithControls1.MediaBrowser.PlayVideo(MediaFile, "", 1, lblnShowBackGroundImage)
        End Select
      End If
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Sub

  Private Sub Play(ByVal MediaFile As String)
    Try
      Dim lblnShowBackGroundImage As Boolean = Me.Doc.Bool("$#Media_Desk#!", "ShowBackGroundImage", False)
      Select Case WhatType(MediaFile)
        Case MediaType.Audio
          MediaBrowserWithControls1.MediaBrowser.PlaySound("Audio.jpg", MediaFile, 1, lblnShowBackGroundImage)
        Case MediaType.Video
          Me.WindowState = FormWindowState.Maximized
          MediaBrowserWithControls1.MediaBrowser.PlayVideo(MediaFile, "", 1, lblnShowBackGroundImage)
      End Select
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Sub

  ''' <summary>
  ''' Classifies the name by the first match of .mp3, .wma or .wmv found anywhere in it, checked in
  ''' that order, so a.mp3.wmv counts as Audio. Any other name raises an Error-type exception
  ''' without assigning a result.
  ''' </summary>
  Private Function WhatType(ByVal MediaFileName As String) As MediaType
    Try
      If InStr(MediaFileName, ".mp3") > 0 Then
        WhatType = MediaType.Audio
      ElseIf InStr(MediaFileName, ".wma") > 0 Then
        WhatType = MediaType.Audio
      ElseIf InStr(MediaFileName, ".wmv") > 0 Then
        WhatType = MediaType.Video
      Else
        Me.RaiseException("Media type not available. mp3,wma,wmv files supported", ExceptionType.Error)
      End If
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Function

  Private Sub MediaBrowserWithControls1_Message(ByVal What As String) Handles MediaBrowserWithControls1.Message
    Try
      ' Rewords the browser's page-navigation messages so they speak of media, then shows them
      ' centered.
      If InStr(What, "No back pages loaded.") > 0 Then
        What = "No back media loaded."
      End If
      If InStr(What, "No forward pages loaded.") > 0 Then
        What = "No forward media loaded."
      End If
      Me.RaiseMessage(What, HorizontalAlignment.Center)
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Sub

  Private Sub MediaBrowserWithControls1_Exception(ByVal Ex As System.Exception) Handles MediaBrowserWithControls1.Exception
    Try
      Me.RaiseException(Ex)
    Catch lException As Exception
      Me.RaiseException(lException)
    End Try
  End Sub

#End Region

End Class
