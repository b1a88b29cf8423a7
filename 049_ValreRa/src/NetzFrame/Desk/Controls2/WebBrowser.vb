' Wraps the ActiveX web browser in a user control that can navigate to URLs and local files or
' build pages itself. For a built page, the HTML overloads start with a DOCTYPE, add META page
' transitions, a background body tag and sound or video tags, write the result to an .ini file
' beside the caller assembly, and navigate the browser to that file. PopFirstRouter records the
' first content shown, only once, so GoFirst can replay it, while the context menu's events drive
' back, forward, home, refresh and stop. BeforeNavigate2 and DocumentComplete keep a cached copy
' of the current body HTML in step with the browser. Errors from most members go to
' RaiseException, and messages from the file helpers are forwarded through RaiseMessage.
Imports System.ComponentModel
Imports System.Collections.Specialized

Imports mshtml
Imports AxSHDocVw
Imports SHDocVw

Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Data.HardDrive

Namespace NetzFrame.Desk.Controls2

<Serializable()> Partial Public Class WebBrowser
    Inherits UserControlZ

#Region " Events "

    ''' <summary>
    ''' Both events carry the tag name of the document element that was clicked or is under the
    ''' pointer; the document event handlers near the end raise them.
    ''' </summary>
    Public Event Document_OnClick(ByVal TagName As String)
    Public Event Document_OnMouseover(ByVal TagName As String)

#End Region

#Region " Classes "

#Region "TextFile"

    ''' <summary>
    ''' Holds the loaded document from DocumentComplete until the next BeforeNavigate2, which sets
    ''' it back to Nothing.
    ''' </summary>
    Private WithEvents mobjHTMLDocument As HTMLDocument
    ''' <summary>
    ''' Replaced by each HTML and NavigateLocal call. Because it is WithEvents, its Message and
    ''' ExceptionMessage events are forwarded for whichever instance is current.
    ''' </summary>
    Private WithEvents mobjTextFile As TextFile
    ''' <summary>
    ''' Created from CallerAssemblyLocation on the first NavigateLocal call and reused afterwards to
    ''' localize file names.
    ''' </summary>
    Private WithEvents mobjFile As File

#End Region

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' SetTextSize passes values 0 to 4 straight to the browser's zoom command, and Larger and
    ''' Smaller keep the stored size inside that range.
    ''' </summary>
    Public Enum Text_Size As Integer
        Smallest = 0
        Smaller = 1
        Medium = 2
        Larger = 3
        Largest = 4
    End Enum

    ''' <summary>
    ''' Null, None and NoTransition are all the value 0, meaning no META tag. InsertTransition turns
    ''' each other member into a RevealTrans transition number one less than its own value.
    ''' </summary>
    Public Enum Transition As Integer
        Null = 0
        None = Null
        NoTransition = Null
        Box_in = 1
        Box_out = 2
        Circle_in = 3
        Circle_out = 4
        Wipe_up = 5
        Wipe_down = 6
        Wipe_right = 7
        Wipe_left = 8
        Vertical_blinds = 9
        Horizontal_blinds = 10
        Checkerboard_across = 11
        Checkerboard_down = 12
        Random_dissolve = 13
        Split_vertical_in = 14
        Split_vertical_out = 15
        Split_horizontal_in = 16
        Split_horizontal_out = 17
        Strips_left_down = 18
        Strips_left_up = 19
        Strips_right_down = 20
        Strips_right_up = 21
        Random_bars_horizontal = 22
        Random_bars_vertical = 23
        Random = 24
    End Enum

    ''' <summary>
    ''' Selects the http-equiv name of the transition META tag; TNavType rejects Null.
    ''' </summary>
    Public Enum TransitionNavType As Integer
        Null = 0
        Page_Enter = 1
        Page_Exit = 2
    End Enum

#End Region

#Region " New "

    ''' <summary>
    ''' Sets the default background image to a file under the folder returned by FindGACRoot. It
    ''' then hooks BeforeNavigate2 by hand so the cached document is cleared before each navigation.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            mstrBackgroundImagePathFileName = ValreRa.NetzFrame.Syztem.Environment.FindGACRoot() & "WebBrowser.Background.gif"
        Catch ex As Exception
            RaiseException(ex)
        End Try
        'Add any initialization after the InitializeComponent() call

        AddHandler AxWebBrowser1.BeforeNavigate2, AddressOf AxWebBrowser1_BeforeNavigate2
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, but passes the caller's assembly location to the base
    ''' control. The HTML overloads and NavigateLocal build their file paths from that location.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            mstrBackgroundImagePathFileName = ValreRa.NetzFrame.Syztem.Environment.FindGACRoot() & "WebBrowser.Background.gif"
        Catch ex As Exception
            RaiseException(ex)
        End Try
        'Add any initialization after the InitializeComponent() call

        AddHandler AxWebBrowser1.BeforeNavigate2, AddressOf AxWebBrowser1_BeforeNavigate2
    End Sub

#End Region

#Region "    Events"

    ''' <summary>
    ''' Each context menu handler forwards to the public method of the same name, so menu actions
    ''' and direct calls behave alike.
    ''' </summary>
    Private Sub ContextMenu_GoBack(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser_ContextMenu1.GoBack
        Try
            GoBack()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub ContextMenu_GoFirst(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser_ContextMenu1.GoFirst
        Try
            GoFirst()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub ContextMenu_GoForward(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser_ContextMenu1.GoForward
        Try
            GoForward()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub ContextMenu_GoHome(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser_ContextMenu1.GoHome
        Try
            GoHome()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub ContextMenu_Refresh(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser_ContextMenu1.Refresh
        Try
            Refresh()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub ContextMenu_StopLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser_ContextMenu1.StopLoad
        Try
            StopLoad()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loading about:blank on first load gives the browser a document with a body, which the
    ''' DocumentBodyHTML setter needs before it can write anything.
    ''' </summary>
    Private Sub WebBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            AxWebBrowser1.Navigate2("about:blank")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Properties & Methods "

#Region " Background "

    Private mstrBackgroundImagePathFileName As String

    Public Property BackgroundImagePathFileName() As String
        Get
            Return mstrBackgroundImagePathFileName
        End Get
        Set(ByVal Background As String)
            mstrBackgroundImagePathFileName = Background
        End Set
    End Property

#End Region

#Region " Transitions "

    Private menuTransition As Transition = Transition.Null

    Public Property DisplayTransition() As Transition
        Get
            Return menuTransition
        End Get
        Set(ByVal Value As Transition)
            menuTransition = Value
        End Set
    End Property

    ''' <summary>
    ''' Padded with a space on each side. The HTML overloads start every page with it and append the
    ''' script directly after.
    ''' </summary>
    Private ReadOnly Property DocType() As String
        Get
            Try
                Return " <!DOCTYPE HTML PUBLIC " & Q & "-//W3C//DTD HTML 4.0 Transitional//EN" & Q & "> "
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

#End Region

#Region " Plays "

    ''' <summary>
    ''' Records the first content shown. Number selects how GoFirst replays it: 1 is sound with an
    ''' image, 2 is sound only, 3 is video and 4 is plain navigation.
    ''' </summary>
    Private mstruFirstRouter As FirstRouter

    Private Sub PopFirstRouter(ByVal Number As Int16, ByVal Info As String, Optional ByVal InsertBackground As Boolean = False, Optional ByVal TitleScript As String = "", Optional ByVal ImageFile As String = "")
        Try
            ' Only the first call ever fills the record, so later plays and navigations leave
            ' GoFirst pointing at the first content.
            If mstruFirstRouter.HasInfo Then Exit Sub
            mstruFirstRouter.HasInfo = True
            mstruFirstRouter.Number = Number
            mstruFirstRouter.ImageFile = ImageFile
            mstruFirstRouter.Info = Info
            mstruFirstRouter.InsertBackground = InsertBackground
            mstruFirstRouter.TitleScript = TitleScript
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#Region " PlaySound "

    ''' <summary>
    ''' Shows ImageFile at a fixed 415 by 371 size while the sound plays. The record is taken before
    ''' HTML runs, because HTML's own Navigate call would otherwise record the generated .ini file
    ''' as code 4.
    ''' </summary>
    Public Sub PlaySound(ByVal ImageFile As String, ByVal SoundFileName As String, Optional ByVal SoundFileLoopTimes As Int16 = 1, Optional ByVal InsertBackground As Boolean = True)
        Try
            Dim strScript As String = "<p><img border=" & Q & "0" & Q & " src=" & Q & ImageFile & Q & " width=" & Q & "415" & Q & " height=" & Q & "371" & Q & "></p>"
            PopFirstRouter(1, SoundFileName, InsertBackground, ImageFile:=ImageFile)
            Me.HTML(strScript, InsertBackground, Transition.Null, 4, Transition.Null, 4, SoundFileName, SoundFileLoopTimes)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a title and a large "Play Sound..." line with the sound attached. It is recorded as
    ''' code 2 before HTML navigates, for the same reason as the image overload.
    ''' </summary>
    Public Sub PlaySound(ByVal SoundFileName As String, Optional ByVal SoundFileLoopTimes As Int16 = 1, Optional ByVal InsertBackground As Boolean = True)
        Try
            Dim strScript As String = "<title>NetzFrame Sound</title><p><font size=" & Q & "7" & Q & ">Play Sound...</font></p>"
            PopFirstRouter(2, SoundFileName, InsertBackground)
            Me.HTML(strScript, InsertBackground, Transition.Null, 4, Transition.Null, 4, SoundFileName, SoundFileLoopTimes)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " PlayVideo "

    ''' <summary>
    ''' TitleScript is used as the page script and the video tag is appended after it; no
    ''' transitions are applied.
    ''' </summary>
    Public Sub PlayVideo(ByVal VideoFileName As String, Optional ByVal TitleScript As String = "", Optional ByVal VideoFileLoopTimes As Int16 = 1, Optional ByVal InsertBackground As Boolean = False)
        Try
            PopFirstRouter(3, VideoFileName, InsertBackground, TitleScript)
            Me.HTML(TitleScript, VideoFileName, VideoFileLoopTimes, InsertBackground, Transition.Null, 4, Transition.Null, 4)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds a page in a fixed order: DOCTYPE, then the script, then both transition META tags
    ''' inserted at the front, the video tag appended at the end, and finally the background body
    ''' tag inserted at the very front. For example, script "&lt;p&gt;x&lt;/p&gt;" with TransitionIn
    ''' Box_in and the background on gives the body tag, then the Page-Enter META with Transition=0,
    ''' then the DOCTYPE and "&lt;p&gt;x&lt;/p&gt;".
    ''' </summary>
    Public Sub HTML(ByVal Script As String, ByVal VideoFileName As String, Optional ByVal VideoFileFileLoopTimes As Int16 = 1, Optional ByVal InsertBackground As Boolean = False, Optional ByVal TransitionIn As Transition = Transition.Null, Optional ByVal TransitionInDuration As Int16 = 4, Optional ByVal TransitionOut As Transition = Transition.Null, Optional ByVal TransitionOutDuration As Int16 = 4)
        Try
            ' The .ini path is built from this location, so without it no page file can be
            ' written.
            If Me.CallerAssemblyLocation Is Nothing Then Throw New Exception("Me.CallerAssemblyLocation is nothing.")
            Dim strIni As String = Me.CallerAssemblyLocation & "ValreRa.NetzFrame.Desk.Browsers.WebBrowser.ini"
            mobjTextFile = New TextFile(strIni)
            Dim strHTML As String = Me.DocType
            strHTML &= Script
            ' IIf evaluates both of its arguments, so InsertTransition runs even for Null and its
            ' result is then discarded. Helpers called here must therefore stay free of side
            ' effects.
            strHTML = IIf(TransitionIn <> Transition.Null, Me.InsertTransition(strHTML, TransitionIn, TransitionNavType.Page_Enter, TransitionInDuration), strHTML)
            ' The exit META is inserted at index 0 after the enter one, so it ends up ahead of the
            ' enter META in the page.
            strHTML = IIf(TransitionOut <> Transition.Null, Me.InsertTransition(strHTML, TransitionOut, TransitionNavType.Page_Exit, TransitionOutDuration), strHTML)
            strHTML = IIf(VideoFileName <> "", Me.InsertVideoFile(strHTML, VideoFileName, VideoFileFileLoopTimes), strHTML)
            strHTML = IIf(InsertBackground, Me.InsertBackground(strHTML), strHTML)
            ' The browser is pointed at the written file, so the file must hold the whole page
            ' before Navigate runs.
            mobjTextFile.WriteOneLine(strHTML)
            Me.Navigate(strIni)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pipeline as the video overload, but it appends a bgsound tag instead. PlaySound and the
    ''' other HTML overloads all end up here.
    ''' </summary>
    Public Sub HTML(ByVal Script As String, Optional ByVal InsertBackground As Boolean = False, Optional ByVal TransitionIn As Transition = Transition.Null, Optional ByVal TransitionInDuration As Int16 = 4, Optional ByVal TransitionOut As Transition = Transition.Null, Optional ByVal TransitionOutDuration As Int16 = 4, Optional ByVal SoundFileName As String = "", Optional ByVal SoundFileLoopTimes As Int16 = 1)
        Try
            Dim strIni As String = Me.CallerAssemblyLocation & "ValreRa.NetzFrame.Desk.Browsers.WebBrowser.ini"
            mobjTextFile = New TextFile(strIni)
            Dim strHTML As String = Me.DocType
            strHTML &= Script
            strHTML = IIf(TransitionIn <> Transition.Null, Me.InsertTransition(strHTML, TransitionIn, TransitionNavType.Page_Enter, TransitionInDuration), strHTML)
            strHTML = IIf(TransitionOut <> Transition.Null, Me.InsertTransition(strHTML, TransitionOut, TransitionNavType.Page_Exit, TransitionOutDuration), strHTML)
            ' A loop count of -1 becomes infinite in InsertSoundFile; other counts are written as
            ' they are.
            strHTML = IIf(SoundFileName <> "", Me.InsertSoundFile(strHTML, SoundFileName, SoundFileLoopTimes), strHTML)
            strHTML = IIf(InsertBackground, Me.InsertBackground(strHTML), strHTML)
            mobjTextFile.WriteOneLine(strHTML)
            Me.Navigate(strIni)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens the builder to a string and uses the string pipeline with no sound.
    ''' </summary>
    Public Sub HTML(ByVal Script As System.Text.StringBuilder, Optional ByVal InsertBackground As Boolean = False, Optional ByVal TransitionIn As Transition = Transition.Null, Optional ByVal TransitionInDuration As Int16 = 4, Optional ByVal TransitionOut As Transition = Transition.Null, Optional ByVal TransitionOutDuration As Int16 = 4)
        Try
            Me.HTML(Script.ToString, InsertBackground, TransitionIn, TransitionInDuration, TransitionOut, TransitionOutDuration)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the pieces with a space after each, so {"&lt;p&gt;a&lt;/p&gt;",
    ''' "&lt;p&gt;b&lt;/p&gt;"} becomes "&lt;p&gt;a&lt;/p&gt; &lt;p&gt;b&lt;/p&gt; ". An empty array
    ''' leaves the string Nothing, which concatenates as empty and gives a page with only the
    ''' DOCTYPE.
    ''' </summary>
    Public Sub HTML(ByVal Scripts As String(), Optional ByVal InsertBackground As Boolean = False, Optional ByVal TransitionIn As Transition = Transition.Null, Optional ByVal TransitionInDuration As Int16 = 4, Optional ByVal TransitionOut As Transition = Transition.Null, Optional ByVal TransitionOutDuration As Int16 = 4)
        Try
            Dim strScript, strAllScripts As String
            For Each strScript In Scripts
                strAllScripts &= strScript & " "
            Next
            Me.HTML(strAllScripts, InsertBackground, TransitionIn, TransitionInDuration, TransitionOut, TransitionOutDuration)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same joining rule as the array overload, applied to a StringCollection.
    ''' </summary>
    Public Sub HTML(ByVal Scripts As StringCollection, Optional ByVal InsertBackground As Boolean = False, Optional ByVal TransitionIn As Transition = Transition.Null, Optional ByVal TransitionInDuration As Int16 = 4, Optional ByVal TransitionOut As Transition = Transition.Null, Optional ByVal TransitionOutDuration As Int16 = 4)
        Try
            Dim strScript, strAllScripts As String
            For Each strScript In Scripts
                strAllScripts &= strScript & " "
            Next
            Me.HTML(strAllScripts, InsertBackground, TransitionIn, TransitionInDuration, TransitionOut, TransitionOutDuration)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Double-quote character used to build quoted attribute values.
    ''' </summary>
    Private Q As Char = """"c

    ''' <summary>
    ''' Maps the nav type to the META http-equiv name. Null throws, and RaiseException reports it.
    ''' </summary>
    Private Function TNavType(ByVal TransitionNavType As TransitionNavType) As String
        Try
            Select Case TransitionNavType
                Case TransitionNavType.Page_Enter : TNavType = "Page-Enter"
                Case TransitionNavType.Page_Exit : TNavType = "Page-Exit"
                Case TransitionNavType.Null : Throw New Exception("TransitionNavType error.")
            End Select
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Prepends a RevealTrans META tag whose Transition number is the enum value minus one; for
    ''' example, Wipe_up (5) with duration 4 gives Duration=4,Transition=4. Null returns an empty
    ''' string and any unlisted value throws.
    ''' </summary>
    Private Function InsertTransition(ByVal HTML As String, ByVal Transition As Transition, ByVal TransitionNavType As TransitionNavType, Optional ByVal TransitionDuration As Int16 = 4) As String
        Try
            Dim str As String
            Dim strNewHTML As String
            Dim strDuration As String = TransitionDuration.ToString
            Select Case Transition
                Case Transition.Box_in : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=0)" & Q & ">")
                Case Transition.Box_out : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=1)" & Q & ">")
                Case Transition.Checkerboard_across : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=10)" & Q & ">")
                Case Transition.Checkerboard_down : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=11)" & Q & ">")
                Case Transition.Circle_in : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=2)" & Q & ">")
                Case Transition.Circle_out : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=3)" & Q & ">")
                Case Transition.Horizontal_blinds : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=9)" & Q & ">")
                Case Transition.Random : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=23)" & Q & ">")
                Case Transition.Random_bars_horizontal : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=21)" & Q & ">")
                Case Transition.Random_bars_vertical : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=22)" & Q & ">")
                Case Transition.Random_dissolve : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=12)" & Q & ">")
                Case Transition.Split_horizontal_in : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=15)" & Q & ">")
                Case Transition.Split_horizontal_out : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=16)" & Q & ">")
                Case Transition.Split_vertical_in : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=13)" & Q & ">")
                Case Transition.Split_vertical_out : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=14)" & Q & ">")
                Case Transition.Strips_left_down : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=17)" & Q & ">")
                Case Transition.Strips_left_up : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=18)" & Q & ">")
                Case Transition.Strips_right_down : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=19)" & Q & ">")
                Case Transition.Strips_right_up : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=20)" & Q & ">")
                Case Transition.Vertical_blinds : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=8)" & Q & ">")
                Case Transition.Wipe_down : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=5)" & Q & ">")
                Case Transition.Wipe_left : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=7)" & Q & ">")
                Case Transition.Wipe_right : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=6)" & Q & ">")
                Case Transition.Wipe_up : str = HTML.Insert(0, "<META http-equiv=" & Q & TNavType(TransitionNavType) & Q & "CONTENT=" & Q & "RevealTrans(Duration=" & strDuration & ",Transition=4)" & Q & ">")
                Case Transition.Null : str = ""
                Case Else : Throw New Exception("Transition type error.")
            End Select
            strNewHTML = str
            Return strNewHTML
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Appends an img tag whose dynsrc plays the video. A count of -1 loops forever, and 3 gives
    ''' loop="3".
    ''' </summary>
    Private Function InsertVideoFile(ByVal HTML As String, ByVal VideoFileName As String, ByVal LoopTimes As Int16) As String
        Try
            Dim strLoopTimes As String
            If LoopTimes = -1 Then
                strLoopTimes = "infinite"
            Else
                strLoopTimes = LoopTimes.ToString
            End If
            Dim str As String = HTML & "<img border=" & Q & "1" & Q & " dynsrc=" & Q & VideoFileName & Q & " loop=" & Q & strLoopTimes & Q & ">"
            InsertVideoFile = str
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Appends a bgsound tag after the existing HTML, using the same loop rule as the video helper.
    ''' </summary>
    Private Function InsertSoundFile(ByVal HTML As String, ByVal SoundFileName As String, ByVal LoopTimes As Int16) As String
        Try
            Dim strLoopTimes As String
            If LoopTimes = -1 Then
                strLoopTimes = "infinite"
            Else
                strLoopTimes = LoopTimes.ToString
            End If
            Dim str As String = HTML & "<bgsound src=" & Q & SoundFileName & Q & " loop=" & Q & strLoopTimes & Q & ">"
            InsertSoundFile = str
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Puts the body tag at index 0, so it comes before everything built so far, including the
    ''' DOCTYPE and any META tags.
    ''' </summary>
    Private Function InsertBackground(ByVal HTML As String) As String
        Try
            Dim str As String = HTML.Insert(0, "<body background=" & Q & "file:///" & mstrBackgroundImagePathFileName & Q & ">")
            InsertBackground = str
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Function

#End Region

#Region " DocumentBody "

    ''' <summary>
    ''' Cached body HTML. It is Nothing from BeforeNavigate2 until DocumentComplete fills it again.
    ''' </summary>
    Private mstrHTML As String

    ''' <summary>
    ''' Reading returns the cache, not the live document. Writing replaces the live body and then
    ''' refreshes the cache through DocumentComplete, because no navigation event fires for an
    ''' innerHTML change. With no document or body loaded, the value is dropped.
    ''' </summary>
    Public Property DocumentBodyHTML() As String
        Get
            Return mstrHTML
        End Get
        Set(ByVal Value As String)
            If Me.AxWebBrowser1 IsNot Nothing AndAlso Me.AxWebBrowser1.Document IsNot Nothing AndAlso Me.AxWebBrowser1.Document.Body IsNot Nothing Then
                Me.AxWebBrowser1.Document.Body.innerHTML = Value
                Me.DocumentComplete()
            End If
        End Set
    End Property

#End Region

#Region " Browser "

#Region " Navigate functions "

    ''' <summary>
    ''' Move to BLANK PAGE.
    ''' </summary>
    Public Sub NavigateToBlank()
        Try
            AxWebBrowser1.Navigate2("about:blank")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Navigate Local URL.
    ''' </summary>
    Public Sub NavigateLocal(ByVal FileName As String, ByVal TransitionIn As Transition, Optional ByVal TransitionInDuration As Int16 = 4, Optional ByVal TransitionOut As Transition = Transition.Null, Optional ByVal TransitionOutDuration As Int16 = 4, Optional ByVal InsertBackground As Boolean = False, Optional ByVal LocalBackupURL As String = "")
        ' Reads the localized file's lines and rebuilds the page through the HTML pipeline so
        ' transitions and a background can be added. The browser ends up showing the generated
        ' .ini file rather than the original file.
        Try
            Cursor.Current = Cursors.WaitCursor
            mstrLocalBackupURL = LocalBackupURL
            ' Created once from CallerAssemblyLocation and reused by later calls.
            If mobjFile Is Nothing Then mobjFile = New File(Me.CallerAssemblyLocation)
            mobjTextFile = New TextFile(mobjFile.Localize(FileName))
            Me.HTML(mobjTextFile.Lines, InsertBackground, TransitionIn, TransitionInDuration, TransitionOut, TransitionOutDuration)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Navigate Local URL.
    ''' </summary>
    Public Sub NavigateLocal(ByVal FileName As String, ByVal InsertBackground As Boolean, Optional ByVal LocalBackupURL As String = "")
        Try
            ' With a background, the file is rebuilt like the overload above but with no
            ' transitions. Without one, it is opened directly and LocalBackupURL is not stored on
            ' that path.
            If InsertBackground Then
                Cursor.Current = Cursors.WaitCursor
                mstrLocalBackupURL = LocalBackupURL
                If mobjFile Is Nothing Then mobjFile = New File(Me.CallerAssemblyLocation)
                mobjTextFile = New TextFile(mobjFile.Localize(FileName))
                Me.HTML(mobjTextFile.Lines, InsertBackground)
                Cursor.Current = Cursors.Default
            Else
                Me.NavigateLocal(FileName)
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Navigate Local URL.
    ''' </summary>
    Public Sub NavigateLocal(ByVal FileName As String)
        ' Opens the localized file directly, so nothing is inserted into it.
        Try
            If mobjFile Is Nothing Then mobjFile = New File(Me.CallerAssemblyLocation)
            Me.Navigate(mobjFile.Localize(FileName))
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Navigate URL.
    ''' </summary>
    ''' <param name="URL">Navigate to this URL.</param>
    Public Sub Navigate(ByVal URL As String)
        Try
            Cursor.Current = Cursors.WaitCursor
            AxWebBrowser1.Navigate2(URL)
            Cursor.Current = Cursors.Default
            ' Records the URL as code 4 only if nothing was recorded before. Every HTML page
            ' passes through here as well.
            Me.PopFirstRouter(4, URL)
            RaiseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the single-argument overload, but first stores the backup URL exposed by
    ''' LocalBackupURL.
    ''' </summary>
    Public Sub Navigate(ByVal URL As String, ByVal LocalBackupURL As String)
        Try
            Cursor.Current = Cursors.WaitCursor
            Me.mstrLocalBackupURL = LocalBackupURL
            AxWebBrowser1.Navigate2(URL)
            Cursor.Current = Cursors.Default
            Me.PopFirstRouter(4, URL)
            RaiseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " ContextMenu - Properties && Methods "

    ''' <summary>
    ''' Replays the recorded first content with a loop count of 1, whatever count was used
    ''' originally; an unknown code throws.
    ''' </summary>
    Public Sub GoFirst()
        Try
            If mstruFirstRouter.HasInfo Then
                Select Case mstruFirstRouter.Number
                    Case 1 : Me.PlaySound(mstruFirstRouter.ImageFile, mstruFirstRouter.Info, 1, mstruFirstRouter.InsertBackground)
                    Case 2 : Me.PlaySound(mstruFirstRouter.Info, 1, mstruFirstRouter.InsertBackground)
                    Case 3 : Me.PlayVideo(mstruFirstRouter.Info, mstruFirstRouter.TitleScript, 1, mstruFirstRouter.InsertBackground)
                    ' If the first content came from HTML directly, Info is the .ini path, which
                    ' by now may hold a later page.
                    Case 4 : Me.Navigate(mstruFirstRouter.Info)
                    Case Else : Throw New Exception("GoFirst() case error.")
                End Select
            Else
                RaiseMessage("No first loaded.")
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Public Sub GoHome()
        Try
            AxWebBrowser1.GoHome()
            RaiseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Sub Refresh()
        Try
            ' Level 3 is REFRESH_COMPLETELY, which forces a full reload.
            AxWebBrowser1.Refresh2(3)
            RaiseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any failure, such as an empty history, is reported as a message instead of going to
    ''' RaiseException.
    ''' </summary>
    Public Sub GoBack()
        Try
            AxWebBrowser1.GoBack()
            RaiseMessage("")
        Catch ex As Exception
            RaiseMessage("No back pages loaded.")
        End Try
    End Sub

    ''' <summary>
    ''' Handles failure the same way as GoBack, for the forward direction.
    ''' </summary>
    Public Sub GoForward()
        Try
            AxWebBrowser1.GoForward()
            RaiseMessage("")
        Catch ex As Exception
            RaiseMessage("No forward pages loaded.")
        End Try
    End Sub

    Public Sub StopLoad()
        Try
            AxWebBrowser1.Stop()
            RaiseMessage("")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts at Smallest (0) whatever the browser's current zoom is, so the first Larger call sets
    ''' Smaller (1).
    ''' </summary>
    Private menuTextSize As Text_Size
    Private mbooInitTextSize As Boolean = True

    ''' <summary>
    ''' Steps up one level at a time, up to Largest (4); at the top it only sends a message.
    ''' </summary>
    Public Sub Larger()
        Try
            If menuTextSize < 4 Then
                menuTextSize += 1
                Me.SetTextSize(menuTextSize)
                RaiseMessage("")
            Else
                RaiseMessage("Text size is at maximum.")
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Steps down one level at a time, down to Smallest (0); at the bottom it only sends a message.
    ''' </summary>
    Public Sub Smaller()
        Try
            If menuTextSize > 0 Then
                menuTextSize += -1
                Me.SetTextSize(menuTextSize)
                RaiseMessage("")
            Else
                RaiseMessage("Text size is at minimum.")
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Public Sub Print()
        Try
            ' QueryStatusWB returns zero when the browser does not support the command, so
            ' printing is only attempted when the browser reports it.
            If Not (AxWebBrowser1.QueryStatusWB(SHDocVw.OLECMDID.OLECMDID_PRINT) = 0) Then _
                AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, _
                SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT, Nothing, Nothing)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Public Sub SetTextSize(ByVal TextSize As Text_Size)
        Try
            ' Stored first, so Larger and Smaller continue from the value set here even when the
            ' zoom command is not available.
            menuTextSize = TextSize
            If Not (AxWebBrowser1.QueryStatusWB(SHDocVw.OLECMDID.OLECMDID_ZOOM) = 0) Then _
                AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT, TextSize, Nothing)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A new page replaces the document, so the body kept from the last one is dropped.
    ''' </summary>
    Private Sub AxWebBrowser1_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event)
        Try
            ' Both fields are cleared so readers of DocumentBodyHTML do not see the previous
            ' page's body while the new page loads.
            mobjHTMLDocument = Nothing
            mstrHTML = Nothing
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the loaded document and keeps its body for DocumentBodyHTML.
    ''' </summary>
    Private Sub DocumentComplete()
        Try
            ' If the cast or the body read fails, the exception goes to RaiseException and the
            ' cache keeps its earlier value.
            mobjHTMLDocument = CType(AxWebBrowser1.Document, HTMLDocument)
            If mobjHTMLDocument IsNot Nothing Then mstrHTML = mobjHTMLDocument.body.innerHTML
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for each completed document and refreshes the cached body.
    ''' </summary>
    Private Sub AxWebBrowser1_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        Try
            DocumentComplete()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " LocalBackupUrl "

    ''' <summary>
    ''' Stored by Navigate and NavigateLocal and exposed through LocalBackupURL.
    ''' </summary>
    Private mstrLocalBackupURL As String

    Public Property LocalBackupURL() As String
        Get
            Return mstrLocalBackupURL
        End Get
        Set(ByVal Value As String)
            mstrLocalBackupURL = Value
        End Set
    End Property

#End Region

#Region " Events "

    ''' <summary>
    ''' Passes the hovered element's tag name on through Document_OnMouseover.
    ''' </summary>
    Private Sub Document_onmouseover_event(ByVal e As IHTMLEventObj)
        Try
            RaiseEvent Document_OnMouseover(e.srcElement.tagName.ToString)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returning True lets the browser carry on with its own click handling after the event is
    ''' raised.
    ''' </summary>
    Private Function Document_onclick_event(ByVal e As IHTMLEventObj) As Boolean
        Try
            RaiseEvent Document_OnClick(e.srcElement.tagName.ToString)
            Return True
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shows this control's context menu 10 pixels up and left of the event coordinates, and
    ''' returns False so the browser's own menu is not shown.
    ''' </summary>
    Private Function Document_oncontextmenu_event(ByVal e As IHTMLEventObj) As Boolean
        Try
            RaiseMessage("")
            Me.ContextMenu.Show(Me, New System.Drawing.Point(e.x - 10, e.y - 10))
            Return False
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only clears the status message and lets the click proceed.
    ''' </summary>
    Private Function mobjHTMLDocument_onclick() As Boolean
        Try
            RaiseMessage("")
            Return True
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

#End Region

#Region " Object Events "

    ''' <summary>
    ''' Forwards the text file's errors and messages through this control, so callers only need to
    ''' listen to one object.
    ''' </summary>
    Private Sub mobjTextFile_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjTextFile.ExceptionMessage
        Me.RaiseException(Message, ExceptionType)
    End Sub

    Private Sub mobjTextFile_Message(ByVal What As String) Handles mobjTextFile.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjFile_Message(ByVal What As String) Handles mobjFile.Message
        RaiseMessage(What)
    End Sub

    ''' <summary>
    ''' Hands each exception raised by the base control to Xception.Handler. If that handler throws,
    ''' the new exception is raised again through RaiseException.
    ''' </summary>
    Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
        Try
            Xception.Handler(Ex)
        Catch handlerEx As Exception
            Me.RaiseException(handlerEx)
        End Try
    End Sub

#End Region

#End Region

End Class

End Namespace
