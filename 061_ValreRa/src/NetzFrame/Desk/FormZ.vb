' Provides an abstract Windows Forms base that funnels errors, warnings and user messages from
' itself and its helper objects into events that subclasses and owners subscribe to. The protected
' RaiseException and RaiseMessage overloads each raise one event inside a Try, or hand off to
' Xception.Handler, and a failure inside a handler is rerouted to the single-exception overload,
' which ends the chain by keeping the message in mstrLastErrorMessage. Events from the registrar,
' help media and message catcher objects are forwarded through the same overloads, with help media
' exceptions detoured through the catcher when one exists. Load and the first Activated together
' run a one-time start sequence: Loaded, optional trial registration, then the subclass's
' ImLoaded. While a WM_CLOSE is handled, an MDI container validates only the controls that contain
' focus before letting the base close proceed.
Imports ValreRa.NetzFrame
Imports ValreRa.NetzFrame.Help
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Registration
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Syztem.WebzDesk

Namespace ValreRa.NetzFrame.Desk
    Public MustInherit Class FormZ : Inherits Form
        ''' <summary>
        ''' mstrDeviceName and mintHelpID are plain storage for DeviceName and HelpID; nothing else
        ''' in this class reads them.
        ''' </summary>
        Private mstrDeviceName As String, mintHelpID As Int16
        ''' <summary>
        ''' Written only when a handler of the Exception event throws inside
        ''' RaiseException(Exception), which is where error reporting stops instead of recursing;
        ''' derived forms can read it to see that last failure.
        ''' </summary>
        Protected mstrLastErrorMessage As String
        Private mstrHelpMediaFileSuffix, mstrHelpMediaRemoteDomainHost As String
        Private mbooHelpMediaShowBackgroundImage As Boolean
        Protected Mode As Mode
        Private mintMaxTrialDays As Int16
        Private mstrMediaDeskInstallerFileLocation As String
        ''' <summary>
        ''' Set by Load and cleared by the first Activated that sees it, so the start sequence in
        ''' FormZ_Activated runs once per load.
        ''' </summary>
        Private mbooLoaded As Boolean
        ''' <summary>
        ''' Only the constructor that takes a caller location sets this; after the parameterless
        ''' constructor it stays Nothing, and every read through CallerAssemblyLocation raises a
        ''' Warning.
        ''' </summary>
        Private mstrCallerAssemblyLocation As String
        'This will be resolved in containing code
        Protected Friend MustOverride Sub ImLoaded()
        'References an exception
        Public Event Exception(ByVal Ex As Exception)
        'Show a message to the user
        Protected Event Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String, ByVal TextAlignment As HorizontalAlignment)
        'Show a message to the user
        Protected Event Message2(ByVal What As String, ByVal What2 As String, ByVal TextAlignment As HorizontalAlignment)
        'Let user know it's close to the end of it's license; that it's time to purchase a license
        Public Event Warning(ByVal Message As String)
        Public Event ExceptionMessages(ByVal Messages As Specialized.StringCollection)
        Public Event ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType)
        ''' <summary>
        ''' Raised with a page address by RaiseException(String), including when the registrar's or
        ''' help media's ExceptionPage events are forwarded.
        ''' </summary>
        Public Event ExceptionURL(ByVal ErrorPageURL As String)
        ''' <summary>
        ''' Carries the failing object next to the exception; raised only by the RaiseException
        ''' overload whose second parameter is Object.
        ''' </summary>
        Public Event ExceptionReflection(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object)
        'Set the developer's info, so he can catch exceptions
        Protected Event Develop(ByVal Info As DeveloperInfoMessageWrapper)
        ''' <summary>
        ''' Raised from KeyUp on every F9 or F12 press, even when Mode already held that value.
        ''' </summary>
        Public Event ModeChanged(ByVal ChangedToMode As Mode)
        ''' <summary>
        ''' Raised by RaiseException(ErrorMessage), not by the overloads that take exceptions or
        ''' texts.
        ''' </summary>
        Public Event ExceptionReset(ByVal Mode As ErrorMessage)
        ''' <summary>
        ''' Raised once per load, on the first activation, before trial registration and ImLoaded.
        ''' </summary>
        Protected Event Loaded()
        Protected Event Message(ByVal What As String, ByVal TextAlignment As HorizontalAlignment)
        ''' <summary>
        ''' Created on first activation only when MaxTrialDays is above zero; its error and message
        ''' events are forwarded one to one through the RaiseException and RaiseMessage overloads
        ''' below.
        ''' </summary>
        Private WithEvents mobjRegistrar As Registrar
        ''' <summary>
        ''' Created lazily by the DeveloperInfo getter and handed to Develop subscribers; its
        ''' Received event stores what they send back.
        ''' </summary>
        Private WithEvents mobjDeveloperInfoMessageWrapper As DeveloperInfoMessageWrapper
        Private mstruDeveloperInfo As DeveloperInfo
        ''' <summary>
        ''' Shared by HelpMediaSetup and HelpMediaShow and created by whichever of those getters is
        ''' read first.
        ''' </summary>
        Private WithEvents mobjHelpMedia As Help.Media
        ''' <summary>
        ''' Exists only after the constructor that takes a caller location; when present it
        ''' intercepts help media exceptions.
        ''' </summary>
        Private WithEvents mobjMessageCatcher As MessageCatcher
        ''' <summary>
        ''' Sets the help media and installer defaults but leaves the caller location and message
        ''' catcher unset, so help media exceptions are raised directly and CallerAssemblyLocation
        ''' warns on each read.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Try
                'This call is required by the Windows Form Designer.
                InitializeComponent()
                'Add any initialization after the InitializeComponent() call
                mstrMediaDeskInstallerFileLocation = "http://files.example/Media-Desk/Media-Desk.zip"
                mbooHelpMediaShowBackgroundImage = True
                mstrHelpMediaRemoteDomainHost = "files.example/NetzFrame/R1/Help/Media"
                mstrHelpMediaFileSuffix = ".wmv"
            Catch Ex As Exception
                ' Only handlers already attached to Exception at this point can see a failure
                ' here.
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Same defaults as the parameterless constructor, plus the caller location and a
        ''' MessageCatcher built from that location and the installer address.
        ''' </summary>
        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New()
            Try
                'This call is required by the Windows Form Designer.
                InitializeComponent()
                'Add any initialization after the InitializeComponent() call
                mstrCallerAssemblyLocation = CallerAssemblyLocation
                mstrMediaDeskInstallerFileLocation = "http://files.example/Media-Desk/Media-Desk.zip"
                ' The installer location is assigned just above because its value is passed into
                ' the catcher here; a later change through MediaDeskInstallerFileLocation only
                ' replaces the field and does not alter the string already passed.
                mobjMessageCatcher = New MessageCatcher(CallerAssemblyLocation, mstrMediaDeskInstallerFileLocation)
                mbooHelpMediaShowBackgroundImage = True
                mstrHelpMediaRemoteDomainHost = "files.example/NetzFrame/R1/Help/Media"
                mstrHelpMediaFileSuffix = ".wmv"
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' When no license key is held yet, reading this raises Develop with the wrapper so a
        ''' subscriber can reply through its Received event, which stores the reply in
        ''' mstruDeveloperInfo; the getter then returns the field as it stands once Develop returns.
        ''' Both report overloads of RaiseException read this property, so they can trigger the same
        ''' request.
        ''' </summary>
        Public Property DeveloperInfo() As DeveloperInfo
            Get
                Try
                    If mobjDeveloperInfoMessageWrapper Is Nothing Then
                        mobjDeveloperInfoMessageWrapper = New DeveloperInfoMessageWrapper
                    End If
                    ' Until a LicenseKey is present, every read raises Develop again.
                    If mstruDeveloperInfo.LicenseKey Is Nothing Then
                        RaiseEvent Develop(mobjDeveloperInfoMessageWrapper)
                    End If
                    Return mstruDeveloperInfo
                Catch Ex As Exception
                    ' On failure the getter falls through and returns the type's default value.
                    RaiseException(Ex)
                End Try
            End Get
            Set(ByVal Info As DeveloperInfo)
                Try
                    mstruDeveloperInfo = Info
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Returns the stored location even when it is missing, after raising Warning; the
        ''' registrar and help media constructors then receive Nothing or an empty string.
        ''' </summary>
        Protected ReadOnly Property CallerAssemblyLocation() As String
            Get
                Try
                    ' In Visual Basic string comparison Nothing equals "", so both the unset and
                    ' the empty case reach the Warning.
                    If mstrCallerAssemblyLocation Is Nothing Or mstrCallerAssemblyLocation = "" Then
                        RaiseEvent Warning("mstrCallerAssemblyLocation is nothing.")
                    End If
                    Return mstrCallerAssemblyLocation
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Consulted only in FormZ_Activated on the first activation after Load: 30 starts the
        ''' registrar with 30, while 0 or a negative value skips it; later changes have no effect
        ''' until the form loads again.
        ''' </summary>
        Public Property MaxTrialDays() As Int16
            Get
                Return mintMaxTrialDays
            End Get
            Set(ByVal NumberOfTrialDays As Int16)
                mintMaxTrialDays = NumberOfTrialDays
            End Set
        End Property
        ''' <summary>
        ''' Only flags the load; the start work waits for Activated, which comes once the form is
        ''' shown.
        ''' </summary>
        Private Sub FormZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try
                'Do not put any code in here without try catch finally
                mbooLoaded = True
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Runs on every activation, but the flag limits the body to the first one after Load. The
        ''' flag is cleared before the registrar and ImLoaded run, so an exception in either is
        ''' reported once and not retried on the next activation, and ImLoaded is not reached if the
        ''' registrar throws.
        ''' </summary>
        Private Sub FormZ_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
            Try
                If mbooLoaded Then
                    RaiseEvent Loaded()
                    mbooLoaded = False
                    'Launch trial registration
                    If mintMaxTrialDays > 0 Then
                        mobjRegistrar = New Registrar(CallerAssemblyLocation)
                        mobjRegistrar.Start(mintMaxTrialDays)
                    End If

                    ' Called last, so subclasses run after Loaded handlers and after any trial
                    ' registration has started.
                    ImLoaded()
                End If
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub

        Public Property DeviceName() As String
            Get
                Try
                    Return mstrDeviceName
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
            Set(ByVal Value As String)
                Try
                    mstrDeviceName = Value
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' The keys of the C# frame and its child windows (MdIframe, MdIclient), as the desk
        ''' controls have them: Key joins Name, Id and Tag with no separator.
        ''' </summary>
        Public Property Guid() As String = String.Empty
        ''' <summary>
        ''' Defaults to 0, so a form named "Main" with no Tag has Key "Main0" until Id is set.
        ''' </summary>
        Public Property Id() As UInteger

        ''' <summary>
        ''' Worked example: Name "Main", Id 7 and Tag "a" give "Main7a"; with Tag Nothing the result
        ''' is "Main7". A non-string Tag contributes its ToString text.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Return Name & Id & If(Tag Is Nothing, "", Tag.ToString)
            End Get
        End Property

        Public Property HelpID() As Int16
            Get
                Return mintHelpID
            End Get
            Set(ByVal HelpID As Int16)
                mintHelpID = HelpID
            End Set
        End Property

        ''' <summary>
        ''' This and the next two properties only store the help media defaults set by the
        ''' constructors; nothing in this class passes them on to Help.Media.
        ''' </summary>
        Public Property HelpMediaRemoteDomainHost() As String
            Get
                Return mstrHelpMediaRemoteDomainHost
            End Get
            Set(ByVal RemoteDomainHost As String)
                mstrHelpMediaRemoteDomainHost = RemoteDomainHost
            End Set
        End Property
        Public Property HelpMediaFileSuffix() As String
            Get
                Return mstrHelpMediaFileSuffix
            End Get
            Set(ByVal Suffix As String)
                mstrHelpMediaFileSuffix = Suffix
            End Set
        End Property
        Public Property HelpMediaShowBackgroundImage() As Boolean
            Get
                Return mbooHelpMediaShowBackgroundImage
            End Get
            Set(ByVal ShowBackgroundImage As Boolean)
                mbooHelpMediaShowBackgroundImage = ShowBackgroundImage
            End Set
        End Property
        'Help media object, containing references to the set and show of it.
        Friend Property HelpMediaSetup() As Help.Media.Setup
            Get
                If mobjHelpMedia Is Nothing Then
                    mobjHelpMedia = New Help.Media(CallerAssemblyLocation)
                End If
                Return mobjHelpMedia
            End Get
            Set(ByVal ChangeTo As Help.Media.Setup)
                mobjHelpMedia = ChangeTo
            End Set
        End Property
        'Help media object, containing references to the set and show of it.
        Friend Property HelpMediaShow() As Help.Media.Show
            Get
                If mobjHelpMedia Is Nothing Then
                    mobjHelpMedia = New Help.Media(CallerAssemblyLocation)
                End If
                Return mobjHelpMedia
            End Get
            Set(ByVal ChangeTo As Help.Media.Show)
                mobjHelpMedia = ChangeTo
            End Set
        End Property

        Public Property MediaDeskInstallerFileLocation() As String
            Get
                Return mstrMediaDeskInstallerFileLocation
            End Get
            Set(ByVal FileLocation As String)
                mstrMediaDeskInstallerFileLocation = FileLocation
            End Set
        End Property

        ''' <summary>
        ''' Each of these protected getters delegates to a shared member of Process or Environment
        ''' as resolved through this file's imports; on an exception it raises it through
        ''' RaiseException and returns the type's default, Nothing for the strings and addresses.
        ''' </summary>
        Protected ReadOnly Property CommandLineArgs() As String()
            Get
                Try
                    Return Process.CommandLineArgs
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property OSType() As OSType
            Get
                Try
                    Return Environment.OSType
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property AssemblyPublicKeyToken() As String
            Get
                Try
                    Return Environment.AssemblyPublicKeyToken
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property MachineDomainName() As String
            Get
                Try
                    Return Environment.MachineDomainName
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property MachineIPaddress() As System.Net.IPAddress
            Get
                Try
                    Return Environment.MachineIPaddress
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property MachineIPaddresses() As System.Net.IPAddress()
            Get
                Try
                    Return Environment.MachineIPaddresses
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property MachineIPaddressesStrings() As String()
            Get
                Try
                    Return Environment.MachineIPaddressesStrings
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        ''' <summary>
        ''' WithDomain defaults to False and is passed through unchanged.
        ''' </summary>
        Protected ReadOnly Property UserName(Optional ByVal WithDomain As Boolean = False) As String
            Get
                Try
                    Return Environment.UserName(WithDomain)
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property
        Protected ReadOnly Property UserDomain() As String
            Get
                Try
                    Return Environment.UserDomain()
                Catch Ex As Exception
                    RaiseException(Ex)
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Warnings go to the Warning event; if a handler throws, the failure moves to the
        ''' Exception event.
        ''' </summary>
        Protected Sub RaiseWarning(ByVal Message As String)
            Try
                RaiseEvent Warning(Message)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Despite the shared name, this overload raises ExceptionReset, not Exception.
        ''' </summary>
        Protected Sub RaiseException(ByVal Mode As ErrorMessage)
            Try
                RaiseEvent ExceptionReset(Mode)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' End point of the error paths in this class: a handler that throws is not reported again,
        ''' only its message is kept in mstrLastErrorMessage, so an error while handling an error
        ''' does not recurse. Overriding this changes where every other overload's failures land.
        ''' </summary>
        Protected Overridable Sub RaiseException(ByVal Ex As Exception)
            Try
                RaiseEvent Exception(Ex)
            Catch Ex2 As Exception
                mstrLastErrorMessage = Ex2.Message
            End Try
        End Sub
        ''' <summary>
        ''' True passes the exception and DeveloperInfo to Xception.Handler, and reading
        ''' DeveloperInfo may first raise Develop; False only raises Exception. Overload resolution
        ''' picks this form over the Object overload whenever the second argument is typed Boolean.
        ''' </summary>
        Protected Overridable Sub RaiseException(ByVal Ex As Exception, ByVal LaunchErrorReport As Boolean)
            Try
                If LaunchErrorReport Then
                    Xception.Handler(Ex, DeveloperInfo)
                Else
                    RaiseEvent Exception(Ex)
                End If
            Catch Ex2 As Exception
                RaiseException(Ex2)
            End Try
        End Sub
        ''' <summary>
        ''' Any second argument that is not a Boolean lands here, raising ExceptionReflection rather
        ''' than Exception.
        ''' </summary>
        Protected Sub RaiseException(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object)
            Try
                RaiseEvent ExceptionReflection(Ex, BustedObjectToReflect)
            Catch Ex2 As Exception
                RaiseException(Ex2)
            End Try
        End Sub
        ''' <summary>
        ''' A single String selects this overload, so a text passed alone is treated as a page
        ''' address and raised through ExceptionURL; adding an ExceptionType selects the
        ''' ExceptionMessage overload instead.
        ''' </summary>
        Protected Sub RaiseException(ByVal ErrorPageURL As String)
            Try
                RaiseEvent ExceptionURL(ErrorPageURL)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        Protected Sub RaiseException(ByVal Message As String, ByVal ExceptionType As ExceptionType)
            Try
                RaiseEvent ExceptionMessage(Message, ExceptionType)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Same split as the Boolean exception overload: True reports through Xception.Handler with
        ''' DeveloperInfo, False falls back to raising ExceptionMessage.
        ''' </summary>
        Protected Overridable Sub RaiseException(ByVal Message As String, ByVal ExceptionType As ExceptionType, ByVal SendReport As Boolean)
            Try
                If SendReport Then
                    Xception.Handler(Message, ExceptionType, DeveloperInfo)
                Else
                    RaiseException(Message, ExceptionType)
                End If
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        Protected Sub RaiseException(ByVal Messages As Specialized.StringCollection)
            Try
                RaiseEvent ExceptionMessages(Messages)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' The three RaiseMessage overloads map one, two or three texts onto Message, Message2 or
        ''' Message3, centered unless an alignment is given; forwarded registrar and help media
        ''' messages always take the centered default.
        ''' </summary>
        Protected Sub RaiseMessage(ByVal What As String, Optional ByVal TextAlignment As HorizontalAlignment = HorizontalAlignment.Center)
            Try
                RaiseEvent Message(What, TextAlignment)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        Protected Sub RaiseMessage(ByVal What1 As String, ByVal What2 As String, Optional ByVal TextAlignment As HorizontalAlignment = HorizontalAlignment.Center)
            Try
                RaiseEvent Message2(What1, What2, TextAlignment)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        Protected Sub RaiseMessage(ByVal What1 As String, ByVal What2 As String, ByVal What3 As String, Optional ByVal TextAlignment As HorizontalAlignment = HorizontalAlignment.Center)
            Try
                RaiseEvent Message3(What1, What2, What3, TextAlignment)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Form-level KeyUp sees keys pressed in a child control only when KeyPreview is set; F9
        ''' switches to Author, F12 to Client, and any other key is ignored.
        ''' </summary>
        Private Sub FormZ_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
            Try
                Select Case e.KeyCode
                    Case Keys.F9
                        ' The Mode field and the Mode type share a name; Mode.Author resolves to
                        ' the type's member while the assignment targets the field.
                        Mode = Mode.Author
                        RaiseEvent ModeChanged(Mode.Author)
                    Case Keys.F12
                        Mode = Mode.Client
                        RaiseEvent ModeChanged(Mode.Client)
                End Select
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' Each registrar event below is forwarded to the form's matching event through the
        ''' overload with the same argument shape.
        ''' </summary>
        Private Sub mobjRegistrar_Exception(ByVal Ex As System.Exception) Handles mobjRegistrar.Exception
            RaiseException(Ex)
        End Sub
        Private Sub mobjRegistrar_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjRegistrar.ExceptionMessage
            RaiseException(ErrorMessage, ExceptionType)
        End Sub
        Private Sub mobjRegistrar_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjRegistrar.ExceptionMessages
            RaiseException(ErrorMessages)
        End Sub
        Private Sub mobjRegistrar_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjRegistrar.ExceptionPage
            RaiseException(ErrorPageURL)
        End Sub
        Private Sub mobjRegistrar_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjRegistrar.ExceptionReflection
            RaiseException(Ex, BustedObjectToReflect)
        End Sub
        Private Sub mobjRegistrar_Message(ByVal What As String) Handles mobjRegistrar.Message
            RaiseMessage(What)
        End Sub
        Private Sub mobjRegistrar_Message2(ByVal What As String, ByVal What2 As String) Handles mobjRegistrar.Message2
            RaiseMessage(What, What2)
        End Sub
        Private Sub mobjRegistrar_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjRegistrar.Message3
            RaiseMessage(What, What2, What3)
        End Sub
        ''' <summary>
        ''' The reply to Develop replaces the stored information, so later DeveloperInfo reads
        ''' return it and stop raising Develop once it carries a license key.
        ''' </summary>
        Private Sub mobjDeveloperInfoMessageWrapper_Received(ByVal DeveloperInfo As Syztem.WebzDesk.DeveloperInfo) Handles mobjDeveloperInfoMessageWrapper.Received
            Try
                mstruDeveloperInfo = DeveloperInfo
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        Private Sub mobjHelpMedia_Exception(ByVal Ex As Exception) Handles mobjHelpMedia.Exception
            Try
                ' When a message catcher exists, help media exceptions are handed to it rather
                ' than raised directly; otherwise they are raised directly. Handed ones come back
                ' out through the catcher's Exception and ExceptionMessage handlers below.
                If mobjMessageCatcher Is Nothing Then
                    RaiseException(Ex)
                Else
                    mobjMessageCatcher.Listen(Ex)
                End If
            Catch Ex2 As Exception
                RaiseException(Ex2)
            End Try
        End Sub
        ''' <summary>
        ''' Same routing as the exception handler above: raised directly without a catcher,
        ''' otherwise handed to the catcher's Listen, but here without a surrounding Try.
        ''' </summary>
        Private Sub mobjHelpMedia_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType) Handles mobjHelpMedia.ExceptionMessage
            If mobjMessageCatcher Is Nothing Then
                RaiseException(ErrorMessage, ExceptionType)
            Else
                mobjMessageCatcher.Listen(ErrorMessage, ExceptionType)
            End If
        End Sub
        ''' <summary>
        ''' These remaining help media events bypass the catcher and are forwarded directly.
        ''' </summary>
        Private Sub mobjHelpMedia_Message(ByVal What As String) Handles mobjHelpMedia.Message
            RaiseMessage(What)
        End Sub
        Private Sub mobjHelpMedia_ExceptionMessages(ByVal ErrorMessages As Specialized.StringCollection) Handles mobjHelpMedia.ExceptionMessages
            RaiseException(ErrorMessages)
        End Sub
        Private Sub mobjHelpMedia_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjHelpMedia.ExceptionPage
            RaiseException(ErrorPageURL)
        End Sub
        Private Sub mobjHelpMedia_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjHelpMedia.ExceptionReflection
            RaiseException(Ex, BustedObjectToReflect)
        End Sub
        Private Sub mobjHelpMedia_Message2(ByVal What As String, ByVal What2 As String) Handles mobjHelpMedia.Message2
            RaiseMessage(What, What2)
        End Sub
        Private Sub mobjHelpMedia_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjHelpMedia.Message3
            RaiseMessage(What, What2, What3)
        End Sub
        Private Sub mobjHelpMedia_Warning(ByVal Message As String) Handles mobjHelpMedia.Warning
            RaiseWarning(Message)
        End Sub
        ''' <summary>
        ''' Catcher output re-enters here; RaiseException(Ex) has no catcher branch, so these calls
        ''' do not loop back into Listen.
        ''' </summary>
        Private Sub mobjMessageCatcher_Exception(ByVal Ex As System.Exception) Handles mobjMessageCatcher.Exception
            RaiseException(Ex)
        End Sub
        Private Sub mobjMessageCatcher_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjMessageCatcher.ExceptionMessage
            RaiseException(ErrorMessage, ExceptionType)
        End Sub
        ''' <summary>
        ''' A click on the form's own surface raises Message with empty text and centered alignment.
        ''' </summary>
        Private Sub Me_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
            Try
                RaiseMessage("")
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub
        ''' <summary>
        ''' True only while WndProc hands a WM_CLOSE to the base; ValidateChildren reads it to
        ''' choose the narrowed validation, and the Finally in WndProc clears it.
        ''' </summary>
        Private mbooClosing As Boolean
        ''' <summary>
        ''' A form that closes validates the focused control and the controls that hold it, as the
        ''' .NET Framework does, and a desk does so before its children's Closing. Mono validates
        ''' every control there, so a box that the user never entered, such as an empty port on
        ''' another page, kept the form, and a desk with it, open; and it validates after the
        ''' children's Closing, so a desk that closed lost an edit still in a child's box.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            ' Set afresh for each message, so any other message leaves it False.
            mbooClosing = (m.Msg = &H10) 'WM_CLOSE
            Try
                ' Only MDI containers validate here; if a validated control fails, returning
                ' without calling the base drops the WM_CLOSE, so the form stays open and its
                ' children never reach Closing. Other forms go straight to the base, which still
                ' sees mbooClosing True if it calls ValidateChildren.
                If mbooClosing AndAlso IsMdiContainer AndAlso Not ValidateChildren() Then Return
                MyBase.WndProc(m)
            Finally : mbooClosing = False : End Try
        End Sub
        Public Overrides Function ValidateChildren() As Boolean
            ' Outside a WM_CLOSE this is the ordinary full validation.
            If Not mbooClosing Then Return MyBase.ValidateChildren()
            Dim colLeftOut As New Collections.Generic.List(Of Control)
            ' Example: a focused text box inside a panel keeps CausesValidation, since both it and
            ' the panel contain focus, while an unfocused port box on another tab page is switched
            ' off and listed.
            LeaveOutOfValidation(Me, colLeftOut)
            ' The Finally restores only the controls listed above, so ones that already had
            ' CausesValidation False stay that way, and it runs even when validation throws.
            Try : Return MyBase.ValidateChildren()
            Finally : colLeftOut.ForEach(Sub(c) c.CausesValidation = True) : End Try
        End Function
        ''' <summary>
        ''' Walks the whole tree depth first, including children of controls just switched off, so
        ''' every unfocused descendant is listed on its own and restored individually.
        ''' </summary>
        Private Shared Sub LeaveOutOfValidation(ByVal Parent As Control, ByVal LeftOut As Collections.Generic.List(Of Control))
            For Each Child As Control In Parent.Controls
                ' ContainsFocus is true for the focused control and every control that holds it,
                ' so exactly that chain stays in validation.
                If Child.CausesValidation AndAlso Not Child.ContainsFocus Then Child.CausesValidation = False : LeftOut.Add(Child)
                LeaveOutOfValidation(Child, LeftOut)
            Next
        End Sub
    End Class
End Namespace
