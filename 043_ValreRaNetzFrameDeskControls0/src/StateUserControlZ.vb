' Implements a user control that holds a MultiState and shares it with nested child controls
' tagged "State", including those inside GroupBoxes at any depth. Assigning MultiState stores it,
' hands it to each tagged child, raises SetState, and then clears every change flag. A child's
' UpdateState replaces this control's MultiState and is raised again upward, and leaving the
' control raises UpdateState as well. Events raised by the held MultiState are relayed into the
' control's RaiseException and RaiseMessage calls. SetState is also raised on Entered, so derived
' controls refresh from the state each time the control is entered.
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
<Serializable()> _
Partial Public Class StateUserControlZ

    Private WithEvents mobjMultiState As MultiState
    Protected Event SetState()
    Public Event UpdateState(ByVal State As MultiState)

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
    ''' <summary>
    ''' The index defaults to "Client". If no MultiState has been assigned, the access throws, the
    ''' Catch reports it, and the getter then returns Nothing.
    ''' </summary>
    Protected Property State(Optional ByVal Index As String = "Client") As State
        Get
            Try
                Return mobjMultiState.State(Index)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As State)
            Try
                mobjMultiState.State(Index) = Value
                ' Only the "Client" entry triggers SetState. Writing any other index, such as
                ' "Server", updates the state silently.
                If Index = "Client" Then
                    RaiseEvent SetState()
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Write-only, so the state can only be read through the protected State property. A Nothing
    ''' value is ignored.
    ''' </summary>
    Public WriteOnly Property MultiState() As MultiState
        Set(ByVal Value As MultiState)
            Try
                If Not (Value Is Nothing) Then
                    mobjMultiState = Value
                    SetControlsState(Value)
                    RaiseEvent SetState()
                    ' The flags are cleared after SetState, so changes made by SetState handlers
                    ' while loading are not reported as pending changes.
                    mobjMultiState.SetAllChanged(False)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property
    Private Sub StateUserControlZ_Entered() Handles MyBase.Entered
        Try
            RaiseEvent SetState()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Public Sub RaiseSetStateEvent()
        Try
            RaiseEvent SetState()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same traversal rules as the document version: direct children plus exact
    ''' GroupBoxes searched recursively, with Count = Controls.Count - 1. With zero controls, Count
    ''' is -1 and the loop is skipped.
    ''' </summary>
    Private Sub SetControlsState(ByVal Value As MultiState)
        Dim intIndex As Integer
        Dim Count As Integer
        Dim Control As Control
        Try
            Count = Me.Controls.Count - 1
            For intIndex = 0 To Count
                Control = Me.Controls.Item(intIndex)
                If Control.GetType.ToString = "System.Windows.Forms.GroupBox" Then
                    PopStateGroupBox(Control, Value)
                ElseIf Not (Control.Tag Is Nothing) Then
                    ' A control tagged "State" must be a StateUserControlZ. Otherwise DirectCast
                    ' throws, and the Catch stops the remaining siblings from being processed.
                    If Control.Tag.ToString = "State" Then
                        DirectCast(Control, StateUserControlZ).MultiState = Value
                        ' Removing the handler before adding it prevents duplicate subscriptions
                        ' when MultiState is assigned repeatedly.
                        RemoveHandler DirectCast(Control, StateUserControlZ).UpdateState, AddressOf StateUserControlZ_UpdateState
                        AddHandler DirectCast(Control, StateUserControlZ).UpdateState, AddressOf StateUserControlZ_UpdateState
                        DirectCast(Control, StateUserControlZ).RaiseSetStateEvent()
                    End If
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub PopStateGroupBox(ByVal Control As Control, ByVal Value As MultiState)
        Dim intIndex As Integer
        Dim Count As Integer
        Dim ctrControl As Control
        Try
            Count = Control.Controls.Count - 1
            For intIndex = 0 To Count
                ctrControl = Control.Controls.Item(intIndex)
                If ctrControl.GetType.ToString = "System.Windows.Forms.GroupBox" Then
                    PopStateGroupBox(ctrControl, Value)
                ElseIf Not (ctrControl.Tag Is Nothing) Then
                    If ctrControl.Tag.ToString = "State" Then
                        DirectCast(ctrControl, StateUserControlZ).MultiState = Value
                        RemoveHandler DirectCast(ctrControl, StateUserControlZ).UpdateState, AddressOf StateUserControlZ_UpdateState
                        AddHandler DirectCast(ctrControl, StateUserControlZ).UpdateState, AddressOf StateUserControlZ_UpdateState
                        DirectCast(ctrControl, StateUserControlZ).RaiseSetStateEvent()
                    End If
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The replacement also rewires the WithEvents relay handlers to the child's MultiState before
    ''' the update is passed upward.
    ''' </summary>
    Private Sub StateUserControlZ_UpdateState(ByVal State As MultiState)
        mobjMultiState = State
        RaiseEvent UpdateState(mobjMultiState)
    End Sub
    Private Sub StateUserControlZ_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Passes Nothing if no MultiState has ever been assigned.
        RaiseEvent UpdateState(mobjMultiState)
    End Sub
    Private Sub mobjMultiState_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjMultiState.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub
    Private Sub mobjMultiState_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles mobjMultiState.ExceptionMessages
        RaiseException(Messages)
    End Sub
    ''' <summary>
    ''' The MultiState's ExceptionPage event supplies an error page URL, which is forwarded to the
    ''' single-string RaiseException overload.
    ''' </summary>
    Private Sub mobjMultiState_ExceptionURL(ByVal ErrorPageURL As String) Handles mobjMultiState.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub
    Private Sub mobjMultiState_Message(ByVal What As String) Handles mobjMultiState.Message
        RaiseMessage(What)
    End Sub
    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
End Class
