' An MDI parent form that holds one proxy and hands it to each proxy-state child it shows. It also
' adds the child's exception handlers and subscribes to the child's UpdateProxy event, so a child
' can swap in another proxy. The proxy field is WithEvents, so the exceptions and messages of the
' proxy currently stored are re-raised through this form's RaiseException and RaiseMessage.
' ProxyChanged fires only through the Proxy setter.
Option Strict On

Imports ValreRa.NetzFrame.Data.Remoting.Channels.Proxy
Imports ValreRa.NetzFrame.Data.Remoting.Client.Proxy
Imports ValreRa.NetzFrame.Data.Remoting.Client

Namespace ValreRa.NetzFrame.Desk

<Serializable()> Public Class ProxyStateMDIParent

    ''' <summary>
    ''' Reassigning this WithEvents field detaches the handlers from the old proxy and attaches them
    ''' to the new one.
    ''' </summary>
    Private WithEvents mobjProxy As Proxy
    Protected Event ProxyChanged()

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        InitializeComponent()
    End Sub
    Protected Overloads Sub ShowChildForm(ByVal ChildForm As OCAProxyStateMDIChild, ByVal OpenOnce As Boolean)
        Try

            'add this form's proxy
            'this child will be doing the actual transfer of data
            'object to and from the server according from
            'where it gets its data.  process post trans data
            AddExceptionHandlers(CType(ChildForm, MDIChild))
            ' The child receives the shared proxy before the base shows it.
            ChildForm.Proxy = Proxy
            AddHandler ChildForm.UpdateProxy, AddressOf UpdateProxy
            MyBase.ShowChildForm(ChildForm, OpenOnce)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Updates the field directly, so events follow the child's new proxy but ProxyChanged is not
    ''' raised.
    ''' </summary>
    Private Sub UpdateProxy(ByVal Proxy As Proxy)
        mobjProxy = Proxy
    End Sub
    Private Sub mobjProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProxy.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
        ' Proxy messages are shown centred, like the other message handlers below.
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjProxy_Exception(ByVal Ex As System.Exception) Handles mobjProxy.Exception
        RaiseException(Ex)
    End Sub
    Private Sub mobjProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProxy.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub
    Private Sub mobjProxy_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjProxy.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub
    Private Sub mobjProxy_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjProxy.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub
    Private Sub mobjProxy_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProxy.Message2
        RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjProxy_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProxy.Message3
        RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub
    Protected Friend Property Proxy() As Proxy
        Get
            Return mobjProxy
        End Get
        Set(ByVal Value As Proxy)
            ' Setting the proxy also rebinds its event handlers before ProxyChanged lets
            ' subclasses react.
            mobjProxy = Value
            RaiseEvent ProxyChanged()
        End Set
    End Property
End Class

End Namespace
