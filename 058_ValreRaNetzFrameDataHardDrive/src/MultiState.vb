' Keeps one lazily created State per index name, stored in a shared Cortex and reached through the
' default State property. Reading an index that is not yet in the Cortex opens its ini-backed
' State, adds it, and returns it; later reads return that same object. Changed and SetAllChanged
' work only on entries already in the Cortex, so an index must be read or assigned first. Errors
' go to RaiseException instead of being thrown to the caller.
#Region "Imports"

Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Syztem

#End Region

Namespace ValreRa.NetzFrame.Data.HardDrive

    <Serializable()> Public Class MultiState
        Inherits ObjectZ

#Region "Constructors"

        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)
            Try
                mobjCortex = New Cortex()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

#Region "Variables"

        ''' <summary>
        ''' Maps each index name to its State object; an entry is added on the first read or on
        ''' assignment.
        ''' </summary>
        Private mobjCortex As Cortex

#End Region

#Region "Properties"

        Default Public Property State(ByVal Index As String) As State
            Get
                Try
                    Dim objN As Neuron = mobjCortex.Item(Index)
                    If objN Is Nothing Then
                        Dim objState As State
                        ' "Client" uses the ini file with no index in its name; any other name,
                        ' such as "Editor", opens
                        ' "ValreRa.NetzFrame.Data.HardDrive.State.Editor.ini" under
                        ' CallerLocation.
                        If Index = "Client" Then
                            objState = New State(CallerLocation)
                        Else
                            objState = New State(CallerLocation, Index, True)
                        End If
                        ' Keeping the new State here lets later reads share its unsaved values and
                        ' its Changed flag.
                        mobjCortex.Add(Index, objState)
                        Return objState
                    Else
                        Return CType(objN.Ob, State)
                    End If
                Catch ex As Exception
                    RaiseException(ex)
                End Try
            End Get
            Set(ByVal Value As State)
                Try
                    ' A False result from Add is turned into an exception so that RaiseException
                    ' handles it.
                    Dim Ok As Boolean = mobjCortex.Add(Index, Value, True)
                    If Not Ok Then
                        Throw New Exception("mobjCortex.Add failed.")
                    End If
                Catch ex As Exception
                    RaiseException(ex)
                End Try
            End Set
        End Property

        Public Sub SetAllChanged(ByVal HasChanged As Boolean)
            Try
                ' GoTop resets the Cortex cursor, so the walk does not begin where an earlier walk
                ' stopped.
                mobjCortex.GoTop()
                Do Until mobjCortex.EOC
                    CType(mobjCortex.NextItem.Ob, State).Changed = HasChanged
                Loop
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Public Property Changed(Optional ByVal Index As String = "Client") As Boolean
            Get
                Try
                    ' A missing index is not created here: reading Changed("Editor") before
                    ' State("Editor") has been used throws "Index does not exist."
                    If mobjCortex.ObExists(Index) Then
                        Return CType(mobjCortex.Item(Index).Ob, State).Changed
                    Else
                        Throw New Exception("Index does not exist.")
                    End If
                Catch ex As Exception
                    ' If RaiseException returns normally, the getter falls through and returns
                    ' False.
                    RaiseException(ex)
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Try
                    If mobjCortex.ObExists(Index) Then
                        CType(mobjCortex.Item(Index).Ob, State).Changed = Value
                    Else
                        Throw New Exception("Index does not exist.")
                    End If
                Catch ex As Exception
                    RaiseException(ex)
                End Try
            End Set
        End Property

#End Region

    End Class

End Namespace
