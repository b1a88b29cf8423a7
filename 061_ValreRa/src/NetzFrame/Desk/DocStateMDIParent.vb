' Hosts document-state child windows and opens a save-changes prompt as another child when any of
' them reports a changed document. ShowChildForm wires each child's change event and error
' handlers before the base class shows it. The change handler passes the wrapper it receives into
' that prompt.
Imports System.ComponentModel
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Security

Namespace ValreRa.NetzFrame.Desk
    <Serializable()> Public Class DocStateMDIParent

#Region "Constructors.."

        Public Sub New()
            MyBase.New()
            '
            'This call is required by the Windows Form Designer.
            '
            InitializeComponent()
        End Sub

        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)
            '
            'This call is required by the Windows Form Designer.
            '
            InitializeComponent()
        End Sub

#End Region

        Protected Overloads Sub ShowChildForm(ByVal ChildForm As ValreRa.NetzFrame.Desk.OCADocStateMDIChild, ByVal OpenOnce As Boolean)

            Try

                ' Subscribed on every call, so each child shown here can raise the save prompt.
                AddHandler ChildForm.DocHasChanged, AddressOf Childform_DocHasChanged

                ' A child that already reports having error handlers is not given another set.
                If Not ChildForm.HasErrorHandlers Then AddExceptionHandlers(ChildForm)

                MyBase.ShowChildForm(ChildForm, OpenOnce)

            Catch Ex As Exception
                RaiseException(Ex)
            End Try

        End Sub

        Private Sub Childform_DocHasChanged(ByVal YNC As YNCMessageWrapper)

            ' The prompt takes this parent's assembly location and the wrapper sent by the child.
            Dim SC As New SaveChangesForm(Me.CallerAssemblyLocation, YNC)

            Try
                Me.ShowChildForm(SC, True)
            Catch Ex As Exception
                RaiseException(Ex)
            End Try

        End Sub

    End Class

End Namespace
