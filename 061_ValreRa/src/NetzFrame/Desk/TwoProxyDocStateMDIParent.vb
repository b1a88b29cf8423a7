' An MDI parent form that owns one shared TwoProxy connection pair and passes its events on. When
' the form loads, the handler creates the pair from the "Client" state if none has been set, then
' calls SetStatus. ShowChildForm gives the current pair to each child and subscribes to that
' child's UpdateTwoProxy, so a pair a child sends back replaces the parent's field. Because the
' field is WithEvents, each replacement moves every Handles subscription below onto the new
' object. Most handlers re-raise a protected event of this form for derived forms, or send error
' and message events to the base RaiseException and RaiseMessage.
Option Strict On
Option Explicit On
Option Infer On

Imports ValreRa.NetzFrame.Data.Remoting.Client
Imports ValreRa.NetzFrame.Data.Com

Namespace ValreRa.NetzFrame.Desk
<Serializable()> _
Partial Public Class TwoProxyDocStateMDIParent
    Inherits DocStateMDIParent


#Region "Declarations"

#Region "Consts"

#End Region

#Region "System Objects"
    ''' <summary>
    ''' Stays Nothing until Loaded runs or the TwoProxy property is set. Any assignment detaches the
    ''' Handles methods from the old object and attaches them to the new one.
    ''' </summary>
    Private WithEvents mobjTwoProxy As TwoProxy
#End Region

#Region "Members"
    Protected Proxy1Name As String
    Protected Proxy2Name As String
#End Region

#Region "Events"


    ''' <summary>
    ''' Raised only by the forwarding handlers in this class, so derived forms learn about
    ''' connection changes by subscribing to these events.
    ''' </summary>
    Protected Event P1_FailedToConnect()
    Protected Event P1_Connected()
    Protected Event P2_Connected()
    Protected Event NewProxy2()
    Protected Event P2_FailedToConnect()
    Protected Event PickAProxy()
    Protected Event NewProxy1()
    Protected Event P2NotConfigured()
    Protected Event P1NotConfigured()
    Protected Event P2TurnedOff()
    Protected Event P1TurnedOff()
    ''' <summary>
    ''' The Check wrapper and the Proxy are passed on exactly as the connection pair raised them.
    ''' </summary>
    Protected Event CheckP2Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy2 As Proxy)
    Protected Event P2_CanConnect()
    Protected Event P1_CanConnect()
    Protected Event BothPsTurnedOff()
    Protected Event BothPsFailedToConnect()
    Protected Event CheckP1Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy1 As Proxy)
    Protected Event BothPsCanConnect()

#End Region

#End Region

#Region "Constructors"
    ''' <summary>
    ''' The parameterless constructor used by the designer. It has no Try, so a failure in
    ''' InitializeComponent propagates to the caller.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler Loaded, AddressOf TwoProxyDocStateMDIParent_Loaded
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)

            ' MyBase.New must be the first statement, which is why it sits outside the Try.
            MyBase.New(CallerAssemblyLocation)

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
        Catch ex As Exception
            ' A designer failure is reported rather than thrown, so construction still goes on and
            ' the Loaded handler is still wired.
            RaiseException(ex)
        End Try

        AddHandler Loaded, AddressOf TwoProxyDocStateMDIParent_Loaded
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting this before the form loads makes the Loaded handler keep the supplied pair instead
    ''' of building one from the Client state.
    ''' </summary>
    Protected Property TwoProxy() As TwoProxy
        Get
            Return mobjTwoProxy
        End Get
        Set(ByVal Value As TwoProxy)
            mobjTwoProxy = Value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' An overload, not an override: a call through a DocStateMDIParent reference runs the base
    ''' version. The child then gets no connection pair and no update handler.
    ''' </summary>
    Protected Overloads Sub ShowChildForm(ByVal ChildForm As ValreRa.NetzFrame.Desk.OCATwoProxyDocStateMDIChild, Optional ByVal OpenOnce As Boolean = False)
        Try
            ' The pair is assigned and the update handler attached before the base shows the
            ' child, so the child already has both when it appears. If the same child instance is
            ' passed twice, the handler is attached twice; the update then runs twice and assigns
            ' the same value each time.
            ChildForm.TwoProxy = mobjTwoProxy

            AddHandler ChildForm.UpdateTwoProxy, AddressOf UpDateTwoProxy

            MyBase.ShowChildForm(ChildForm, OpenOnce)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub TwoProxyDocStateMDIParent_Loaded()
        Try
            ' The connection pair reads its hosts and ports from the Client state; its status comes
            ' from those settings until a proxy connects.
            If mobjTwoProxy Is Nothing Then mobjTwoProxy = New TwoProxy(State("Client"))
            ' Runs whether the pair was just created or supplied earlier through the property, so
            ' its status is always refreshed on load.
            mobjTwoProxy.SetStatus()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub UpDateTwoProxy(ByVal Value As ValreRa.NetzFrame.Data.Remoting.Client.TwoProxy)
        Try
            ' Assigning the WithEvents field moves every Handles subscription in this class to the
            ' new pair, so later events come from the object the child supplied.
            mobjTwoProxy = Value
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Unlike most handlers, this one has no Try. An exception thrown by a derived form's handler
    ''' therefore travels back to the connection pair that raised the check.
    ''' </summary>
    Private Sub mobjTwoProxy_CheckP1Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy1 As Proxy) Handles mobjTwoProxy.CheckP1Connect
        RaiseEvent CheckP1Connect(Check, Proxy1)
    End Sub

    Private Sub mobjTwoProxy_CheckP2Connect(ByVal Check As BooleanMessageWrapper, ByVal Proxy2 As Proxy) Handles mobjTwoProxy.CheckP2Connect
        RaiseEvent CheckP2Connect(Check, Proxy2)
    End Sub

    Private Sub mobjTwoProxy_BothPsCanConnect() Handles mobjTwoProxy.BothPsCanConnect
        Try
            RaiseEvent BothPsCanConnect()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_BothPsTurnedOff() Handles mobjTwoProxy.BothPsTurnedOff
        Try
            RaiseEvent BothPsTurnedOff()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P1_CanConnect() Handles mobjTwoProxy.P1_CanConnect
        Try
            RaiseEvent P1_CanConnect()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P1TurnedOff() Handles mobjTwoProxy.P1TurnedOff
        Try
            RaiseEvent P1TurnedOff()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2_CanConnect() Handles mobjTwoProxy.P2_CanConnect
        Try
            RaiseEvent P2_CanConnect()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2TurnedOff() Handles mobjTwoProxy.P2TurnedOff
        Try
            RaiseEvent P2TurnedOff()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each exception-style event from the pair goes to the base RaiseException overload whose
    ''' parameters match. Any failure while reporting is itself reported as an exception.
    ''' </summary>
    Private Sub mobjTwoProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjTwoProxy.ExceptionMessage
        Try
            RaiseException(ErrorMessage, ExceptionType)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjTwoProxy.ExceptionMessages
        Try
            RaiseException(ErrorMessages)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjTwoProxy.ExceptionPage
        Try
            RaiseException(ErrorPageURL)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjTwoProxy.ExceptionReflection
        Try
            RaiseException(Ex, BustedObjectToReflect)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Private Sub mobjTwoProxy_Message(ByVal What As String) Handles mobjTwoProxy.Message
        Try
            ' Every message from the pair, whether it has one, two or three parts, is shown
            ' centred.
            RaiseMessage(What, HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjTwoProxy.Message2
        Try
            RaiseMessage(What, What2, HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjTwoProxy.Message3
        Try
            RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P1_Connected() Handles mobjTwoProxy.P1_Connected
        Try
            RaiseEvent P1_Connected()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The pair's P1_Failed event is exposed to derived forms under the name P1_FailedToConnect;
    ''' P2_Failed below follows the same pattern.
    ''' </summary>
    Private Sub mobjTwoProxy_P1_Failed() Handles mobjTwoProxy.P1_Failed
        Try
            RaiseEvent P1_FailedToConnect()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2_Connected() Handles mobjTwoProxy.P2_Connected
        Try
            RaiseEvent P2_Connected()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2_Failed() Handles mobjTwoProxy.P2_Failed
        Try
            RaiseEvent P2_FailedToConnect()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passed on as-is; choosing a proxy is left to whichever derived form handles PickAProxy.
    ''' </summary>
    Private Sub mobjTwoProxy_PickAProxy() Handles mobjTwoProxy.PickAProxy
        Try
            RaiseEvent PickAProxy()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_Exception(ByVal Ex As System.Exception) Handles mobjTwoProxy.Exception
        Try
            ' The catch variable is named exc because Visual Basic names are case-insensitive, so
            ' ex would clash with the Ex parameter.
            RaiseException(Ex)
        Catch exc As Exception
            RaiseException(exc)
        End Try
    End Sub

    Private Sub mobjTwoProxy_NewProxy1() Handles mobjTwoProxy.NewProxy1
        Try
            RaiseEvent NewProxy1()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_NewProxy2() Handles mobjTwoProxy.NewProxy2
        Try
            RaiseEvent NewProxy2()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P1NotConfigured() Handles mobjTwoProxy.P1NotConfigured
        Try
            RaiseEvent P1NotConfigured()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2NotConfigured() Handles mobjTwoProxy.P2NotConfigured
        Try
            RaiseEvent P2NotConfigured()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The last forwarder: the combined failure has its own event, separate from the two per-proxy
    ''' failure events above.
    ''' </summary>
    Private Sub mobjTwoProxy_BothPsFailedToConnect() Handles mobjTwoProxy.BothPsFailedToConnect
        Try
            RaiseEvent BothPsFailedToConnect()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
