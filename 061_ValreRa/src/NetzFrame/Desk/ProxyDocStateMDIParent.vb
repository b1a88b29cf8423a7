' An MDI parent form that holds one proxy object and shares it with the proxy-aware child forms it
' opens. Each child it shows gets the parent's current proxy and exception handlers. The parent
' also listens for the child's UpdateProxy event, so a child can replace the shared proxy later.
' Because the proxy field is declared WithEvents, the exception and message events of whichever
' proxy is currently stored are turned into this form's own RaiseException and RaiseMessage calls.
' ProxyChanged is raised only when the Proxy property is set, not when a child updates the proxy.
Option Strict On

Imports ValreRa.NetzFrame.Data.Remoting.Channels.Proxy
Imports ValreRa.NetzFrame.Data.Remoting.Client.Proxy
Imports ValreRa.NetzFrame.Data.Remoting.Client

Namespace ValreRa.NetzFrame.Desk

<Serializable()> _
Public Class ProxyDocStateMDIParent

    ''' <summary>
    ''' Raised only by the Proxy setter, so subclasses can react when code assigns a proxy.
    ''' </summary>
    Protected Event ProxyChanged()
    ''' <summary>
    ''' Assigning this WithEvents field moves all the Handles subscriptions below to the new proxy.
    ''' Events from a proxy that has been replaced are no longer relayed.
    ''' </summary>
    Private WithEvents mobjProxy As Proxy

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        InitializeComponent()
    End Sub
    Protected Overloads Sub ShowChildForm(ByVal ChildForm As OCAProxyDocStateMDIChild, ByVal OpenOnce As Boolean)
        Try
            ' Document-state children get exception handlers only when they have none yet. This
            ' keeps the parent from being wired to them twice.
            If ChildForm.HasErrorHandlers = False Then
                'then add error handlers to the ChildForm
                'this form will handle bubbled up events
                'that may cascade down from it's children
                AddExceptionHandlers(CType(ChildForm, MDIChild))
            End If
            ' The child must hold the proxy before the base shows it, so the child can use the
            ' proxy as soon as it opens.
            ChildForm.Proxy = Proxy                'add this form's proxy
            AddHandler ChildForm.UpdateProxy, AddressOf UpdateProxy
            MyBase.ShowChildForm(ChildForm, OpenOnce)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the document-state overload, this one adds exception handlers every time, without
    ''' checking HasErrorHandlers.
    ''' </summary>
    Protected Overloads Sub ShowChildForm(ByVal ChildForm As OCAProxyStateMDIChild, ByVal OpenOnce As Boolean)
        Try

            'add this form's proxy
            'this child will be doing the actual transfer of data
            'object to and from the server according from
            'where it gets its data.  process post trans data
            AddExceptionHandlers(CType(ChildForm, MDIChild))
            ChildForm.Proxy = Proxy
            AddHandler ChildForm.UpdateProxy, AddressOf UpdateProxy
            MyBase.ShowChildForm(ChildForm, OpenOnce)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the field directly rather than through the property, so a child's update rebinds the
    ''' proxy events but does not raise ProxyChanged.
    ''' </summary>
    Private Sub UpdateProxy(ByVal Proxy As Proxy)
        mobjProxy = Proxy
    End Sub
    ''' <summary>
    ''' Each proxy event handler below forwards its arguments unchanged to the matching base-form
    ''' overload. Message text is always centred.
    ''' </summary>
    Private Sub mobjProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProxy.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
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
            ' Setting Nothing also raises ProxyChanged and simply stops proxy events from being
            ' relayed.
            mobjProxy = Value
            RaiseEvent ProxyChanged()
        End Set
    End Property
End Class

End Namespace
