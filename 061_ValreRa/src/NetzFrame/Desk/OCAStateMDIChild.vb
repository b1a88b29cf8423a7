' An MDI child form base that holds a MultiState of named State entries, with "Client" as the
' default key, and ties that state to the base form's OK, Apply, Cancel and Closing events.
' Assigning a MultiState clears its changed flags and, when PopStateControls is True, pushes it
' into nested controls tagged "State". Those controls can hand a new MultiState back through their
' UpdateState event. A close with an unsaved Client state is cancelled, and StateHasChanged hands
' out the YNCMessageWrapper, whose Yes/No/Cancel reply decides whether the state is published,
' discarded or kept open.
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.Com
Imports System.Runtime.Remoting

Namespace ValreRa.NetzFrame.Desk

<Serializable()> Public Class OCAStateMDIChild

    Private WithEvents mobjMultiState As MultiState
    Protected Friend WithEvents mobjYNCMessageWrapper As YNCMessageWrapper
    'This is the event security hooks for OCA
    'can be used to override the close event
    Friend Event StateHasChanged(ByVal YNCMessageWrapper As YNCMessageWrapper)

#Region " Declarations/Constructors "
    Public Event UpdateState(ByVal MultiState As MultiState)
    Protected Event SetWinGUI()
    Protected Event SetState()

    ''' <summary>
    ''' Defaults to False, so SetControlsState does nothing until PopStateControls is set to True.
    ''' </summary>
    Private mbooPopStateControls As Boolean
    ''' <summary>
    ''' This constructor creates no MultiState, so reading State fails inside its handler and
    ''' returns Nothing, which is why ImLoaded then raises its warning.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mobjYNCMessageWrapper = New YNCMessageWrapper
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        mobjYNCMessageWrapper = New YNCMessageWrapper
        Try
            'This call is required by the Windows Form Designer.
            Me.InitializeComponent()
            ' The MultiState is created only after InitializeComponent, so designer code runs
            ' before any state exists.
            mobjMultiState = New MultiState(CallerAssemblyLocation)

        Catch ex As Exception : RaiseException(ex) : End Try
    End Sub
#End Region

#Region " IMLoaded Method "
    ''' <summary>
    ''' The Changed flag is cleared after SetState, so edits made while subscribers populate the
    ''' form do not trigger the close prompt. SetWinGUI is raised whether or not a Client state
    ''' exists.
    ''' </summary>
    Protected Friend Overrides Sub ImLoaded()
        Try
            If Me.State("Client") IsNot Nothing Then
                RaiseEvent SetState()
                Me.State("Client").Changed = False
            Else
                RaiseWarning("State is nothing, you may want the other constructor.")
            End If

            RaiseEvent SetWinGUI()
        Catch ex As Exception : RaiseException(ex) : End Try
    End Sub

#End Region
    ''' <summary>
    ''' Index defaults to "Client". The setter ignores Nothing, and only an assignment to "Client"
    ''' raises SetState, so State("Other") = x stores the value without refreshing the form.
    ''' </summary>
    Protected Property State(Optional ByVal Index As String = "Client") As State
        Get
            Try : Return mobjMultiState.State(Index)
            Catch ex As Exception : RaiseException(ex) : End Try
        End Get
        Set(ByVal Value As State)
            Try
                If Value IsNot Nothing Then
                    mobjMultiState.State(Index) = Value
                    If Index = "Client" Then RaiseEvent SetState()
                End If
            Catch ex As Exception : RaiseException(ex) : End Try
        End Set
    End Property
    Protected Friend WriteOnly Property MultiState() As MultiState

        Set(ByVal Value As MultiState)
            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Me.mobjMultiState = Value

                '   Clear all changed flags in all states ...
                mobjMultiState.SetAllChanged(False)
                SetControlsState(Me, mobjMultiState)
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Catch ex As Exception : RaiseException(ex) : End Try
        End Set
    End Property

#Region " Control State "
    Public Property PopStateControls() As Boolean
        Get
            Return mbooPopStateControls
        End Get
        Set(ByVal Value As Boolean)
            mbooPopStateControls = Value
        End Set
    End Property
    ''' <summary>
    ''' Walks the control tree depth first. The recursive call runs for every child, tagged or not,
    ''' so tagged controls inside containers are reached. Each tagged control gets the same
    ''' MultiState and then is told to raise its own SetState.
    ''' </summary>
    Private Sub SetControlsState(ByVal Control As Control, ByVal Value As MultiState)
        Try
            If PopStateControls = False Then Exit Sub
            Dim intX As Integer
            If Control.Controls.Count < 1 Then Exit Sub
            Dim intCount As Integer = Control.Controls.Count - 1
            Dim aControl As Windows.Forms.Control

            For intX = 0 To intCount
                aControl = Control.Controls(intX)
                If Not aControl.Tag Is Nothing Then
                    If aControl.Tag.ToString = "State" Then
                        CType(aControl, Desk.Controls0.StateUserControlZ).MultiState = Value
                        ' The handler is removed before it is added, so assigning MultiState more
                        ' than once leaves one subscription per control rather than a growing
                        ' number.
                        RemoveHandler CType(aControl, Desk.Controls0.StateUserControlZ).UpdateState, AddressOf StateUserControlZ_UpdateState
                        AddHandler CType(aControl, Desk.Controls0.StateUserControlZ).UpdateState, AddressOf StateUserControlZ_UpdateState
                        CType(aControl, Desk.Controls0.StateUserControlZ).RaiseSetStateEvent()
                    End If
                End If
                SetControlsState(aControl, Value)
            Next
        Catch ex As Exception : RaiseException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces only the form's reference. Unlike the MultiState setter, it neither clears changed
    ''' flags nor repopulates controls.
    ''' </summary>
    Private Sub StateUserControlZ_UpdateState(ByVal State As MultiState)
        Try
            Me.mobjMultiState = State
        Catch ex As Exception : RaiseException(ex) : End Try
    End Sub

#End Region

#Region " Able Event Handlers "
    ''' <summary>
    ''' OK and Apply both publish the current MultiState and leave its Changed flags as they are.
    ''' </summary>
    Private Sub OCAStateMDIChild_OK() Handles MyBase.OK
        RaiseEvent UpdateState(mobjMultiState)
    End Sub

    Private Sub OCAStateMDIChild_Apply() Handles MyBase.Apply
        RaiseEvent UpdateState(mobjMultiState)
    End Sub
    ''' <summary>
    ''' Clears only the Client state's flag, so a following close is not intercepted.
    ''' </summary>
    Private Sub OCAStateMDIChild_Cancel() Handles MyBase.Cancel
        If Me.State IsNot Nothing Then Me.State.Changed = False
    End Sub
    Private Sub OCAStateMDIChild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '   first, we retrieve the state, 
        '   Next, interogate the value
        If Me.State IsNot Nothing AndAlso Me.State.Changed Then
            ' The close is stopped here, and the user's answer returns through
            ' mobjYNCMessageWrapper_Received, which may call Close again.
            e.Cancel = True
            RaiseEvent StateHasChanged(mobjYNCMessageWrapper)
        End If
    End Sub
#End Region

#Region " YNCMessageWrapper Handlers "
    Protected Friend Sub mobjYNCMessageWrapper_Received(ByVal YNC As YNC) Handles mobjYNCMessageWrapper.Received
        Try
            Select Case YNC
                Case YNC.Yes

                    '   Critical line of Code ...
                    RaiseEvent UpdateState(mobjMultiState)
                    ' Clearing the flag before Close lets the Closing handler allow this second
                    ' close. Without it, the prompt would be raised again.
                    Me.State.Changed = False
                    Me.Close()
                Case YNC.No
                    ' No calls Cancel_Event and then closes without publishing.
                    Me.Cancel_Event()
                    Me.Close()
                Case YNC.Cancel
                    ' Cancel leaves the form open, as the earlier close was already cancelled in
                    ' Closing.
                    Me.TopMost = True
                    Exit Sub
            End Select
        Catch ex As Exception : RaiseException(ex) : End Try

    End Sub
#End Region

#Region ":: Access to State Object(most dynamic member(s) on objects) "

    ''' <summary>
    ''' Lets subclasses publish any MultiState, not only the one the form holds.
    ''' </summary>
    Protected Sub Update_State(ByVal aMultiState As MultiState)
        RaiseEvent UpdateState(aMultiState)
    End Sub

#End Region

#Region ":: State Object Events... "

    ''' <summary>
    ''' These handlers relay MultiState's errors and messages to the base class's Raise methods, and
    ''' messages are always centered.
    ''' </summary>
    Private Sub mobjMultiState_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjMultiState.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjMultiState_Message(ByVal What As String) Handles mobjMultiState.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjMultiState_Exception(ByVal Ex As System.Exception) Handles mobjMultiState.Exception
        RaiseException(Ex)
    End Sub
    Private Sub mobjMultiState_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjMultiState.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub
    Private Sub mobjMultiState_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjMultiState.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub
    Private Sub mobjMultiState_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjMultiState.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub
    Private Sub mobjMultiState_Message2(ByVal What As String, ByVal What2 As String) Handles mobjMultiState.Message2
        RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub
    Private Sub mobjMultiState_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjMultiState.Message3
        RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub

#End Region

End Class
End Namespace
