' Hosts MDI child forms around one shared MultiState and reacts to what those children report. The
' constructor that takes CallerAssemblyLocation builds the MultiState and message wrapper.
' ShowChildForm then subscribes to each child's UpdateState, StateHasChanged and Cancel events and
' hands the child that same MultiState instance. A child's update replaces the shared state,
' writes the "Client" state to disk and clears every change flag. A change notice opens a
' save-changes child, and a cancel clears the flags. Messages and exceptions raised by the
' MultiState are passed on through this form's RaiseMessage and RaiseException overloads.
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.base
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Desk

    <Serializable()> _
    Partial Public Class StateMDIParent

        ' methods
        ' ********************
        ' ********************
        Public Sub New()

            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Only this constructor creates the MultiState. After the parameterless one, the indexer
        ''' getter reports an exception and ImLoaded warns instead of raising SetState.
        ''' </summary>
        Public Sub New(ByVal CallerAssemblyLocation As String)

            MyBase.New(CallerAssemblyLocation)

            Try

                InitializeComponent()

                '*******************************
                mobjYNCMessageWrapper = New YNCMessageWrapper

                '*******************************
                mobjMultiState = New MultiState(CallerAssemblyLocation)

            Catch ex As Exception

                ' Errors are reported rather than rethrown, so a failed MultiState construction
                ' leaves the field Nothing.
                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' SetState handlers run first, and then the "Client" Changed flag is reset. Any change
        ''' marks set while those handlers fill the form are discarded. The base load logic runs
        ''' afterwards, and SetWinGUI is raised last.
        ''' </summary>
        Protected Friend Overrides Sub ImLoaded()

            Try

                ' This goes through the default indexer. Without a MultiState, the getter reports
                ' an exception and returns Nothing, which leads to the warning branch.
                If Me("Client") Is Nothing = False Then

                    RaiseEvent SetState()
                    Me("Client").Changed = False

                Else

                    RaiseWarning("State is nothing, you may want the other constructor.")

                End If

                MyBase.ImLoaded()

                RaiseEvent SetWinGUI()

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ' events
        ' ****************************
        ' ****************************
        Protected Event SetWinGUI()
        Friend Event StateHasChanged(ByVal YNCMessageWrapper As YNCMessageWrapper)
        Protected Event UpdateState(ByVal MultiState As MultiState)
        Protected Event SetState()

        ' properties
        ' ******************************
        ' ******************************
        Private WithEvents mobjMultiState As MultiState
        Protected Friend WithEvents mobjYNCMessageWrapper As YNCMessageWrapper

        ''' <summary>
        ''' This is the default property, so Me(key) lands here.
        ''' </summary>
        Protected Friend Default Property State(ByVal Index As String) As State
            Get

                ' The exception is caught here, so callers receive Nothing instead of an error
                ' when no MultiState exists.
                Try

                    If mobjMultiState Is Nothing = True Then

                        Throw New Exception("Use other constructor and set CallerAssemblyLocation.")

                    Else

                        State = mobjMultiState.State(Index)

                    End If

                Catch ex As Exception

                    RaiseException(ex)
                End Try

            End Get
            Set(ByVal Value As State)

                Try

                    ' Assigning Nothing is silently ignored and leaves the stored state untouched.
                    If Value Is Nothing = False Then

                        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

                        mobjMultiState.State(Index) = Value

                        ' Only the "Client" key raises SetState, which matches the key that
                        ' ImLoaded checks.
                        If Index = "Client" Then

                            RaiseEvent SetState()

                        End If

                        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

                    End If

                Catch ex As Exception

                    RaiseException(ex)

                End Try

            End Set
        End Property



        ' user interface methods
        ' ****************************
        ' ****************************
        Protected Overloads Sub ShowChildForm(ByVal ChildForm As OCAStateMDIChild, ByVal OpenOnce As Boolean)

            Try

                ' The handlers are attached before the form is shown, so events raised while it
                ' loads already reach this parent.
                AddHandler ChildForm.UpdateState, AddressOf Update_State
                AddHandler ChildForm.StateHasChanged, AddressOf State_HasChanged
                AddHandler ChildForm.Cancel, AddressOf ChildForm_Cancel

                'Add the exception handlers here
                If ChildForm.HasErrorHandlers = False Then AddExceptionHandlers(CType(ChildForm, MDIChild))

                'Next, add in our fun state machine object
                ChildForm.MultiState = mobjMultiState

                'Show the form now...
                MyBase.ShowChildForm(ChildForm, OpenOnce)

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ' event handlers
        ' ****************************
        ' ****************************
        ''' <summary>
        ''' A child's Cancel drops its edits from the shared states: none of them counts as changed.
        ''' </summary>
        Private Sub ChildForm_Cancel()

            Try

                If mobjMultiState IsNot Nothing Then mobjMultiState.SetAllChanged(False)

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' The save-changes form goes through this class's ShowChildForm, so it gets the same event
        ''' wiring and shared state, and OpenOnce is True.
        ''' </summary>
        Private Sub State_HasChanged(ByVal YNCMessageWrapper As YNCMessageWrapper)

            Try

                ShowChildForm(New SaveChangesForm(CallerAssemblyLocation, YNCMessageWrapper), True)

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub
        ''' <summary>
        ''' The ordering matters here. The adopted MultiState is persisted before subscribers are
        ''' notified, and the change flags are cleared only after the UpdateState event. This lets
        ''' handlers still see which states were changed.
        ''' </summary>
        Private Sub Update_State(ByVal MultiState As MultiState)

            Try

                If Not MultiState Is Nothing Then

                    mobjMultiState = MultiState

                    ' If "Client" is not an Extended, the cast throws, the catch below reports it,
                    ' and UpdateState is not raised.
                    DirectCast(mobjMultiState.State("Client"), Extended).WriteToDisk()
                    RaiseEvent UpdateState(MultiState)
                    mobjMultiState.SetAllChanged(False)

                End If

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub

        ''' <summary>
        ''' These handlers map each MultiState event to the matching RaiseException or RaiseMessage
        ''' overload, so the form's listeners see one stream of messages.
        ''' </summary>
        Private Sub mobjMultiState_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjMultiState.ExceptionMessage

            Try

                RaiseException(Message, ExceptionType)

            Catch ex As Exception

                RaiseException(ex)

            End Try

        End Sub
        Private Sub mobjMultiState_Message(ByVal What As String) Handles mobjMultiState.Message

            Try

                RaiseMessage(What)

            Catch ex As Exception

                RaiseException(ex)

            End Try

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

            RaiseMessage(What, What2)

        End Sub
        Private Sub mobjMultiState_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjMultiState.Message3

            RaiseMessage(What, What2, What3)

        End Sub
    End Class

End Namespace
