' Wraps a remoting client Proxy and relays its message and exception events into the control's own
' RaiseMessage and RaiseException calls. Because the field is declared WithEvents, assigning the
' Proxy property wires the handlers to the new object and unwires them from the old one. The
' control marks itself with the "ProxyState" tag when it loads.
Imports ValreRa.NetzFrame.Syztem
<Serializable()> _
Partial Public Class ProxyStateUserControlZ

    Private WithEvents mobjProxy As ValreRa.NetzFrame.Data.Remoting.Client.Proxy

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub ProxyStateUserControlZ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tag is only present after Load has fired, so code that reads Tag before the control
        ' loads will not find it.
        Me.Tag = "ProxyState"
    End Sub
    Protected Friend Property Proxy() As ValreRa.NetzFrame.Data.Remoting.Client.Proxy
        Get
            Return mobjProxy
        End Get
        Set(ByVal Value As ValreRa.NetzFrame.Data.Remoting.Client.Proxy)
            ' Setting Nothing detaches all the relay handlers below.
            mobjProxy = Value
        End Set
    End Property
    Private Sub mobjProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjProxy.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
        RaiseMessage(What)
    End Sub
    Private Sub mobjProxy_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles mobjProxy.ExceptionMessages
        RaiseException(Messages)
    End Sub
    ''' <summary>
    ''' The proxy's ExceptionPage event carries an error page URL, which is passed to the
    ''' single-string RaiseException overload.
    ''' </summary>
    Private Sub mobjProxy_ExceptionURL(ByVal ErrorPageURL As String) Handles mobjProxy.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub
    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
End Class
