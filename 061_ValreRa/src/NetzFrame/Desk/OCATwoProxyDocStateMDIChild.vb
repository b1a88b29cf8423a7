' Relays the events of a single remoting TwoProxy object into an MDI document form. Error, message
' and warning events are passed to the base form's RaiseException, RaiseMessage and RaiseWarning.
' Connection-status events are raised again as protected events of the same meaning, so derived
' forms can react without holding the proxy themselves. The shared state is the one mobjTwoProxy
' field, set through the TwoProxy property. When TwoProxy reports a new first or second proxy, the
' form first raises the assembly-level UpdateTwoProxy with the current object and then raises the
' matching NewProxy event.
Namespace ValreRa.NetzFrame.Desk
<Serializable()> Public Class OCATwoProxyDocStateMDIChild
    Inherits OCADocStateMDIChild

    ''' <summary>
    ''' Declared WithEvents, so assigning a new object through the TwoProxy property moves every
    ''' Handles clause below from the old instance to the new one. Assigning Nothing detaches all of
    ''' them, and no relayed events arrive until a new object is set.
    ''' </summary>
    Private WithEvents mobjTwoProxy As Data.Remoting.Client.TwoProxy

#Region " Boilerplate Code "

    ''' <summary>
    ''' Each protected event below mirrors a TwoProxy event of the same meaning and is raised only
    ''' from the handlers further down. Derived forms subscribe to these instead of the proxy
    ''' itself.
    ''' </summary>
    Protected Delegate Sub P1_ConnectedEventHandler()
    Protected Event P1_Connected As P1_ConnectedEventHandler

    Protected Delegate Sub P1NotConfiguredEventHandler()
    Protected Event P1NotConfigured As P1NotConfiguredEventHandler

    Protected Delegate Sub P1_FailedToConnectEventHandler()
    Protected Event P1_FailedToConnect As P1_FailedToConnectEventHandler

    Protected Delegate Sub P2TurnedOffEventHandler()
    Protected Event P2TurnedOff As P2TurnedOffEventHandler

    Protected Delegate Sub P2_ConnectedEventHandler()
    Protected Event P2_Connected As P2_ConnectedEventHandler

    Protected Delegate Sub NewProxy2EventHandler()
    Protected Event NewProxy2 As NewProxy2EventHandler

    Protected Delegate Sub BothPsCanConnectEventHandler()
    Protected Event BothPsCanConnect As BothPsCanConnectEventHandler

    Protected Delegate Sub P1TurnedOffEventHandler()
    Protected Event P1TurnedOff As P1TurnedOffEventHandler

    Protected Delegate Sub P2_FailedToConnectEventHandler()
    Protected Event P2_FailedToConnect As P2_FailedToConnectEventHandler

    Protected Delegate Sub BothPsFailedToConnectEventHandler()
    Protected Event BothPsFailedToConnect As BothPsFailedToConnectEventHandler

    Protected Delegate Sub P2_CanConnectEventHandler()
    Protected Event P2_CanConnect As P2_CanConnectEventHandler

    Protected Delegate Sub PickAProxyEventHandler()
    Protected Event PickAProxy As PickAProxyEventHandler

    Protected Delegate Sub BothPsTurnedOffEventHandler()
    Protected Event BothPsTurnedOff As BothPsTurnedOffEventHandler

    Protected Delegate Sub NewProxy1EventHandler()
    Protected Event NewProxy1 As NewProxy1EventHandler

    ''' <summary>
    ''' The check events forward TwoProxy's Check and Proxy arguments unchanged, so a subscriber
    ''' receives the same values that TwoProxy passed.
    ''' </summary>
    Protected Delegate Sub CheckP2ConnectEventHandler(ByVal Check As Data.Com.BooleanMessageWrapper, ByVal Proxy2 As Data.Remoting.Client.Proxy)
    Protected Event CheckP2Connect As CheckP2ConnectEventHandler
    Protected Delegate Sub CheckP1ConnectEventHandler(ByVal Check As Data.Com.BooleanMessageWrapper, ByVal Proxy1 As Data.Remoting.Client.Proxy)
    Protected Event CheckP1Connect As CheckP1ConnectEventHandler
    Protected Delegate Sub P2NotConfiguredEventHandler()
    Protected Event P2NotConfigured As P2NotConfiguredEventHandler

    ''' <summary>
    ''' Friend rather than Protected, so code elsewhere in this assembly can subscribe and learn
    ''' which TwoProxy instance the form now holds.
    ''' </summary>
    Friend Delegate Sub UpdateTwoProxyEventHandler(ByVal Value As Data.Remoting.Client.TwoProxy)
    Friend Event UpdateTwoProxy As UpdateTwoProxyEventHandler

    Protected Delegate Sub P1_CanConnectEventHandler()
    Protected Event P1_CanConnect As P1_CanConnectEventHandler

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each overload passes its arguments to the base constructor with the same signature before
    ''' the designer initialisation runs.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String, ByVal DocPathFileName As String)
        MyBase.New(CallerAssemblyLocation, DocPathFileName)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The setter only stores the reference. Because the field is WithEvents, this assignment is
    ''' also what attaches the handlers below.
    ''' </summary>
    Protected Friend Property TwoProxy() As Data.Remoting.Client.TwoProxy
        Get
            Return Me.mobjTwoProxy
        End Get
        Set(ByVal Value As Data.Remoting.Client.TwoProxy)
            Me.mobjTwoProxy = Value
        End Set
    End Property

#Region " TwoProxies general "
    ''' <summary>
    ''' The exception-type, message-list, page and reflection variants each call the base
    ''' RaiseException overload with the same arguments, so their reporting is decided by the base
    ''' form.
    ''' </summary>
    Private Sub mobjTwoProxy_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjTwoProxy.ExceptionMessage
        Me.RaiseException(ErrorMessage, ExceptionType)
    End Sub
    Private Sub mobjTwoProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjTwoProxy.ExceptionMessages
        Me.RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjTwoProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjTwoProxy.ExceptionPage
        Me.RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjTwoProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjTwoProxy.ExceptionReflection
        Me.RaiseException(Ex, BustedObjectToReflect)
    End Sub
    ''' <summary>
    ''' All three message variants fix the alignment to Center, so text from the proxy is shown
    ''' centred whatever the caller would otherwise choose.
    ''' </summary>
    Private Sub mobjTwoProxy_Message(ByVal What As String) Handles mobjTwoProxy.Message
        Me.RaiseMessage(What, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjTwoProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjTwoProxy.Message2
        Me.RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjTwoProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjTwoProxy.Message3
        Me.RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' These four relays have no Try block, so an exception thrown by a subscriber propagates back
    ''' into TwoProxy's RaiseEvent call.
    ''' </summary>
    Private Sub mobjTwoProxy_BothPsCanConnect() Handles mobjTwoProxy.BothPsCanConnect
        RaiseEvent BothPsCanConnect()
    End Sub
    Private Sub mobjTwoProxy_BothPsTurnedOff() Handles mobjTwoProxy.BothPsTurnedOff
        RaiseEvent BothPsTurnedOff()
    End Sub
    Private Sub mobjTwoProxy_CheckP1Connect(ByVal Check As Data.Com.BooleanMessageWrapper, ByVal Proxy1 As Data.Remoting.Client.Proxy) Handles mobjTwoProxy.CheckP1Connect
        RaiseEvent CheckP1Connect(Check, Proxy1)
    End Sub

    Private Sub mobjTwoProxy_CheckP2Connect(ByVal Check As Data.Com.BooleanMessageWrapper, ByVal Proxy2 As Data.Remoting.Client.Proxy) Handles mobjTwoProxy.CheckP2Connect
        RaiseEvent CheckP2Connect(Check, Proxy2)
    End Sub

    ''' <summary>
    ''' UpdateTwoProxy is raised before NewProxy1, so assembly-level listeners already hold the
    ''' current object when derived-form handlers run. If an UpdateTwoProxy subscriber throws,
    ''' NewProxy1 is skipped and the error goes to RaiseException.
    ''' </summary>
    Private Sub mobjTwoProxy_NewProxy1() Handles mobjTwoProxy.NewProxy1
        Try
            RaiseEvent UpdateTwoProxy(Me.mobjTwoProxy)
            RaiseEvent NewProxy1()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same order as the NewProxy1 handler: UpdateTwoProxy first, then NewProxy2, inside
    ''' one Try block.
    ''' </summary>
    Private Sub mobjTwoProxy_NewProxy2() Handles mobjTwoProxy.NewProxy2
        Try
            RaiseEvent UpdateTwoProxy(Me.mobjTwoProxy)
            RaiseEvent NewProxy2()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' From here on, each relay wraps its RaiseEvent in Try. An exception thrown by a derived
    ''' form's handler is reported through RaiseException and does not travel back into TwoProxy.
    ''' </summary>
    Private Sub mobjTwoProxy_P1_CanConnect() Handles mobjTwoProxy.P1_CanConnect
        Try
            RaiseEvent P1_CanConnect()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P1TurnedOff() Handles mobjTwoProxy.P1TurnedOff
        Try
            RaiseEvent P1TurnedOff()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2_CanConnect() Handles mobjTwoProxy.P2_CanConnect
        Try
            RaiseEvent P2_CanConnect()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2TurnedOff() Handles mobjTwoProxy.P2TurnedOff
        Try
            RaiseEvent P2TurnedOff()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' If reporting the proxy's exception itself throws, that second exception is reported in turn.
    ''' A failure there is not caught and propagates to TwoProxy.
    ''' </summary>
    Private Sub mobjTwoProxy_Exception(ByVal Ex As System.Exception) Handles mobjTwoProxy.Exception
        Try
            Me.RaiseException(Ex)
        Catch ex2 As Exception
            Me.RaiseException(ex2)
        End Try
    End Sub
    Private Sub mobjTwoProxy_P1_Connected() Handles mobjTwoProxy.P1_Connected
        Try
            RaiseEvent P1_Connected()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The proxy's P1_Failed is exposed under the different name P1_FailedToConnect. P2_Failed is
    ''' mapped the same way further down.
    ''' </summary>
    Private Sub mobjTwoProxy_P1_Failed() Handles mobjTwoProxy.P1_Failed
        Try
            RaiseEvent P1_FailedToConnect()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2_Connected() Handles mobjTwoProxy.P2_Connected
        Try
            RaiseEvent P2_Connected()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2_Failed() Handles mobjTwoProxy.P2_Failed
        Try
            RaiseEvent P2_FailedToConnect()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' PickAProxy carries no arguments, so a subscriber must read any choice it needs from the
    ''' TwoProxy property.
    ''' </summary>
    Private Sub mobjTwoProxy_PickAProxy() Handles mobjTwoProxy.PickAProxy
        Try
            RaiseEvent PickAProxy()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P1NotConfigured() Handles mobjTwoProxy.P1NotConfigured
        Try
            RaiseEvent P1NotConfigured()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_P2NotConfigured() Handles mobjTwoProxy.P2NotConfigured
        Try
            RaiseEvent P2NotConfigured()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Warnings go to RaiseWarning, not to the exception path. Only a failure while raising the
    ''' warning is reported as an exception.
    ''' </summary>
    Private Sub mobjTwoProxy_Warning(ByVal Message As String) Handles mobjTwoProxy.Warning
        Try
            Me.RaiseWarning(Message)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjTwoProxy_BothPsFailedToConnect() Handles mobjTwoProxy.BothPsFailedToConnect
        Try
            RaiseEvent BothPsFailedToConnect()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Doc related "

    ''' <summary>
    ''' Attached to the base form's Closing event. The body never touches e.Cancel, so this handler
    ''' does not hold back closing and leaves the proxy field as it is.
    ''' </summary>
    Private Sub OCATwoProxyDocStateMDIChild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

#End Region

End Class
End Namespace
