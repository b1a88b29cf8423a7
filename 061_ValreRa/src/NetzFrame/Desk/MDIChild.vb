' Defines an MDI child form that does not open other forms itself: it raises ShowChildForm, and
' MDIParent.ShowChildForm subscribes to that event when it shows the child, so a form the child
' asks for is placed in the same frame. The parent also wires the child's exception events to its
' own handlers and records that here in HasErrorHandlers.
Imports ValreRa.NetzFrame.HelpMedia
Imports ValreRa.NetzFrame.Registration
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Desk
'=====================================================================
'Class: MDIChild
'=====================================================================
<Serializable()> _
Public Class MDIChild
    Inherits FormZ

    ''' <summary>
    ''' Carries the form to show and whether an already open instance should be reused instead of a
    ''' new one being shown.
    ''' </summary>
    Public Event ShowChildForm(ByVal MDIChild As MDIChild, ByVal OpenOnce As Boolean)
    ''' <summary>
    ''' Set to True by MDIParent.AddExceptionHandlers; MDIParent.ShowChildForm checks it so a child
    ''' passed in again does not get a second set of exception handlers.
    ''' </summary>
    Friend HasErrorHandlers As Boolean

    Private mstrHelpMediaFileSuffix As String

    '=====================================================================
    'Method: Constructor
    '=====================================================================
    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            mstrHelpMediaFileSuffix = ".wmv"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: Constructor
    '=====================================================================
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            InitializeComponent()
            mstrHelpMediaFileSuffix = ".wmv"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
    'Method: ImLoaded
    '=====================================================================
    Protected Friend Overrides Sub ImLoaded()

    End Sub

    '=====================================================================
    'Method: ShowChildForm
    '=====================================================================
    Protected Sub ShowChildFormInFrame(ByVal MDIChild As MDIChild, ByVal OpenOnce As Boolean)
        Try
            ' With no subscriber this does nothing, so the request only has effect once
            ' MDIParent.ShowChildForm has wired this child.
            RaiseEvent ShowChildForm(MDIChild, OpenOnce)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '=====================================================================
End Class
End Namespace
