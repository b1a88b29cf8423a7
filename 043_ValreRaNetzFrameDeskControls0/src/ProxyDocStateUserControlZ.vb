<Serializable()> _
Partial Public Class ProxyDocStateUserControlZ

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' The InitializeComponent here leaves the "DocState" tag in place, so a parent's Doc
    ''' cascade still reaches this control.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This is one more handler on the same Exception event, next to those of the base classes.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
End Class
