' Holds a remoting client proxy for an MDI child form and passes the proxy's exception and message
' events to the form's own RaiseException and RaiseMessage members. Messages are always shown
' centered. Setting Proxy stores the reference first, then raises UpdateProxy for listeners inside
' the assembly, then ProxyChanged for derived classes.
Namespace ValreRa.NetzFrame.Desk
    <Serializable()>
    Public Class OCAProxyStateMDIChild
        Friend Event UpdateProxy(ByVal Proxy As ValreRa.NetzFrame.Data.Remoting.Client.Proxy)
        Protected Event ProxyChanged()

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub
        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Because this field is WithEvents, assigning a new proxy unhooks the handlers below from
        ''' the old one and hooks the new one; assigning Nothing leaves no proxy events handled.
        ''' </summary>
        Private WithEvents mobjProxy As ValreRa.NetzFrame.Data.Remoting.Client.Proxy
        Public Overridable Property Proxy() As ValreRa.NetzFrame.Data.Remoting.Client.Proxy
            Get
                Return Me.mobjProxy
            End Get
            Set(ByVal Value As ValreRa.NetzFrame.Data.Remoting.Client.Proxy)
                ' Stored before either event fires, so handlers that read Proxy see the new value;
                ' an exception thrown by a listener reaches the setter's caller.
                Me.mobjProxy = Value
                ' Raised on every set, including when the same proxy or Nothing is assigned.
                RaiseEvent UpdateProxy(Value)
                RaiseEvent ProxyChanged()
            End Set
        End Property
        Private Sub mobjProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProxy.ExceptionMessage
            Me.RaiseException(Message, ExceptionType)
        End Sub
        Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
            Me.RaiseMessage(What, HorizontalAlignment.Center)
        End Sub
        Private Sub mobjProxy_Exception(ByVal Ex As System.Exception) Handles mobjProxy.Exception
            Me.RaiseException(Ex)
        End Sub
        Private Sub mobjProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProxy.ExceptionMessages
            Me.RaiseException(ErrorMessages)
        End Sub
        Private Sub mobjProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjProxy.ExceptionPage
            Me.RaiseException(ErrorPageURL)
        End Sub
        Private Sub mobjProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjProxy.ExceptionReflection
            Me.RaiseException(Ex, BustedObjectToReflect)
        End Sub
        ''' <summary>
        ''' The two-part and three-part message events pass each part on unchanged, with the same
        ''' centered alignment.
        ''' </summary>
        Private Sub mobjProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProxy.Message2
            Me.RaiseMessage(What, What2, HorizontalAlignment.Center)
        End Sub
        Private Sub mobjProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProxy.Message3
            Me.RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
        End Sub
    End Class
End Namespace
