Namespace ValreRa.NetzFrame.Desk
    <Serializable()>
    Public Class OCAProxyDocStateMDIChild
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
        Public Sub New(ByVal CallerAssemblyLocation As String, ByVal DocPathFileName As String)
            MyBase.New(CallerAssemblyLocation, DocPathFileName)

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Private WithEvents mobjProxy As ValreRa.NetzFrame.Data.Remoting.Client.Proxy
        ''' <summary>
        ''' Assigning through WithEvents moves the handlers below from the old proxy to the new one;
        ''' setting Nothing leaves none attached.
        ''' </summary>
        Public Overridable Property Proxy() As ValreRa.NetzFrame.Data.Remoting.Client.Proxy
            Get
                Return Me.mobjProxy
            End Get
            Set(ByVal Value As ValreRa.NetzFrame.Data.Remoting.Client.Proxy)
                ' The field is set before either event so listeners reading Proxy see the new
                ' value. A throwing listener is reported through RaiseException rather than to the
                ' caller, the new proxy stays set, and ProxyChanged is skipped if UpdateProxy
                ' throws.
                Try
                    Me.mobjProxy = Value
                    RaiseEvent UpdateProxy(Value)
                    RaiseEvent ProxyChanged()
                Catch ex As Exception
                    Me.RaiseException(ex)
                End Try
            End Set
        End Property
        Private Sub mobjProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProxy.ExceptionMessage
            Me.RaiseException(Message, ExceptionType)
        End Sub
        Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message
            Me.RaiseMessage(What, HorizontalAlignment.Center)
        End Sub
    End Class
End Namespace
