Imports ValreRa.NetzFrame.Syztem.Composite
Imports ValreRa.NetzFrame.Syztem.WebzDesk

Imports System.Collections.Specialized
Imports System.Net

Namespace ValreRa.NetzFrame.Syztem

  ''' <summary>
  ''' ObjectZ is the main object in the ValreRa.NetzFrame.Syztem.
  ''' Everything else that is built into ValreRa.NetzFrame.Syztem
  ''' references this object.
  ''' </summary>
  <Serializable()> _
  Public MustInherit Class ObjectZ

#Region " Delegates and Events "

    Public Delegate Sub DeveloperExceptionEventHandler _
    (ByVal Ex As Exception, ByVal aDeveloperInfo As DeveloperInfo)

    Public Delegate Sub ExceptionEventHandler _
    (ByVal Ex As Exception)

    Public Delegate Sub ExceptionMessageEventHandler _
    (ByVal ErrorMessage As String, _
    ByVal ExceptionType As ExceptionType)

    Public Delegate Sub ExceptionMessagesEventHandler _
    (ByVal ErrorMessages As StringCollection)

    Public Delegate Sub ExceptionPageEventHandler _
    (ByVal ErrorPageURL As String)

    Public Delegate Sub ExceptionReflectionEventHandler _
    (ByVal Ex As Exception, ByVal BustedObjectToReflect As Object)

    Public Delegate Sub Message2EventHandler _
    (ByVal What As String, ByVal What2 As String)

    Public Delegate Sub Message3EventHandler _
    (ByVal What As String, ByVal What2 As String, ByVal What3 As String)

    Public Delegate Sub MessageEventHandler _
    (ByVal What As String)

    Public Delegate Sub WarningEventHandler _
    (ByVal Message As String)

    ''' <summary>
    ''' Raised only through the protected Raise methods. With no handler attached, RaiseEvent does
    ''' nothing and the report is dropped.
    ''' </summary>
    Public Event Warning As WarningEventHandler
    Public Event Message As MessageEventHandler
    Public Event Message2 As Message2EventHandler
    Public Event Message3 As Message3EventHandler

    Public Event ExceptionMessages As ExceptionMessagesEventHandler
    Public Event Exception As ExceptionEventHandler
    Public Event ExceptionMessage As ExceptionMessageEventHandler
    Public Event ExceptionPage As ExceptionPageEventHandler
    Public Event ExceptionReflection As ExceptionReflectionEventHandler
    Public Event DeveloperException As DeveloperExceptionEventHandler

#End Region

#Region " ObjectZ Constructors "

    ''' <summary>
    ''' Leaves CallerLocation unset, so every read of CallerLocation raises Warning.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal CallerLocation As String)
      mstrCallerLocation = CallerLocation
    End Sub

#End Region

#Region " ObjectZ Private Member Variables "

    Private mstrCallerLocation As String

#End Region

#Region " ObjectZ Global Public Properties "

    ''' <summary>
    '''   Required location to find certain binaries in order to construct addtional information. 
    '''   Binaries not included with ValreRa framework and can be user defined. 
    '''   Warns user that this property wasn't set.
    ''' </summary>
    ''' <value>Example: "\bin" folder, or "\webservices\bin" folder.</value>
    ''' <returns>Pathway of particular folder location.</returns>
    Protected ReadOnly Property CallerLocation() As String
      Get
        Try
          ' In VB a Nothing string compares equal to "", so this test covers both cases; the value
          ' is still returned after the warning.
          If mstrCallerLocation = "" Or mstrCallerLocation Is Nothing Then
            RaiseEvent Warning("CallerLocation is nothing. Use other constructor.")
          End If
          Return mstrCallerLocation
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    ''' <summary>
    ''' Each wrapper forwards to the Shared Environment member, which handles its own errors. This
    ''' Catch only sees errors that escape it.
    ''' </summary>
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

    ''' <summary>
    ''' Environment.MachineIPaddresses has no Try, so DNS failures from it are caught here and
    ''' passed to the overridable RaiseException.
    ''' </summary>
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
          Return Environment.UserDomain
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

#End Region

#Region " ObjectZ Public Methods "

    Protected Sub RaiseWarning(ByVal Message As String)
      RaiseEvent Warning(Message)
    End Sub

    ''' <summary>
    ''' A single String is treated as an error page URL, not a message. To report a message with its
    ''' kind, use the overload taking ExceptionType.
    ''' </summary>
    Protected Sub RaiseException(ByVal ErrorPageURL As String)
      RaiseEvent ExceptionPage(ErrorPageURL)
    End Sub

    ''' <summary>
    ''' Reports several messages in one ExceptionMessages event, handing over the collection as
    ''' given.
    ''' </summary>
    Protected Sub RaiseException(ByVal ErrorMessages As StringCollection)
      Dim strMessage As String
      Dim strEnum As StringEnumerator = ErrorMessages.GetEnumerator
      While strEnum.MoveNext()
        strMessage = strEnum.Current
      End While
      RaiseEvent ExceptionMessages(ErrorMessages)
    End Sub

    ''' <summary>
    ''' Error gets passed down to this procedure by default.
    ''' This void is overridden in the specialized layers of the framework.
    ''' </summary>
    ''' <param name="Ex">Exception.</param>
    Protected Overridable Sub RaiseException(ByVal Ex As Exception)
      RaiseEvent Exception(Ex)
    End Sub

    Protected Overridable Sub RaiseException(ByVal Ex As Exception, ByVal aDeveloperInfo As DeveloperInfo)
      RaiseEvent DeveloperException(Ex, aDeveloperInfo)
    End Sub

    ''' <summary>
    ''' True sends the error to Xception.Handler and raises no event. False raises Exception
    ''' directly, so an override of RaiseException(Ex) is not called.
    ''' </summary>
    Protected Overridable Sub RaiseException(ByVal Ex As Exception, ByVal LaunchValreRaErrorReport As Boolean)
      If LaunchValreRaErrorReport Then
        Xception.Handler(Ex)
      Else
        RaiseEvent Exception(Ex)
      End If
    End Sub

    ''' <summary>
    ''' Overload resolution prefers the more specific type. A Boolean or DeveloperInfo second
    ''' argument goes to those overloads, and any other object lands here.
    ''' </summary>
    Protected Sub RaiseException(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object)
      RaiseEvent ExceptionReflection(Ex, BustedObjectToReflect)
    End Sub

    Protected Sub RaiseException(ByVal ErrorMessage As String, _
                                 ByVal ExceptionType As ExceptionType)
      RaiseEvent ExceptionMessage(ErrorMessage, ExceptionType)
    End Sub

    ''' <summary>
    ''' Each arity has its own event, so a Message handler does not receive two- or three-part
    ''' messages.
    ''' </summary>
    Protected Sub RaiseMessage(ByVal What As String)
      RaiseEvent Message(What)
    End Sub

    Protected Sub RaiseMessage(ByVal What As String, _
                               ByVal What2 As String)
      RaiseEvent Message2(What, What2)
    End Sub

    Protected Sub RaiseMessage(ByVal What As String, _
                               ByVal What2 As String, _
                               ByVal What3 As String)
      RaiseEvent Message3(What, What2, What3)
    End Sub

#End Region

  End Class

#Region " Enum ExceptionType "

  ''' <summary>
  ''' Provides an enumeration list for what type of warning the object is raising.
  ''' </summary>
  <Serializable()> Public Enum ExceptionType

    ''' <summary>
    ''' Indicates a system exception will be raised.
    ''' </summary>
    System

    ''' <summary>
    ''' Indicates a database exception will be raised.
    ''' </summary>
    Database

    ''' <summary>
    ''' Indicates a validation exception will be raised.
    ''' </summary>
    Validation

    ''' <summary>
    ''' Indicates a connection exception will be raised.
    ''' </summary>
    Connection

    ''' <summary>
    ''' Indicates a license exception will be raised.
    ''' </summary>
    License

    ''' <summary>
    ''' The kinds that the other parts of the framework report under their own names.
    ''' </summary>
    Normal
    Warning
    Server
    Configuration
    Critical
    Information
    Info
    ServerDataBase
    ServerCertificate
    AlertOnly
    WebService
    None
    General
    Fatal
    [Error]
    ReviewRequired
    ValidationError
    UserMessage
    Unspecified
    NullReference
    Notice
    Local
    Expected
    Exception
    EndUserException
    Deplorable

  End Enum

#End Region

End Namespace
