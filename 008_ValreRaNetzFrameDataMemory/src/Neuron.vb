' Wraps one stored object together with the string key it is filed under and reports key changes
' through KeyChanged. A Cortex that stores a Neuron through its Item setter listens to that event
' and forwards it as ItemKeyChanged. NeuronSelect adds a Selected flag that CortexSelect reads to
' choose which entries its walk returns.
Option Explicit On
Option Strict On

Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class Neuron

#Region "Events"
    Public Event KeyChanged(ByVal NewKey As String, ByVal OldKey As String)
#End Region

#Region "Init"
Public Sub New()

End Sub
#End Region

#Region "Properties"
Public Property Ob() As Object
    Get
        Return Me.mobj
    End Get
    Set(ByVal Value As Object)
        Me.mobj = Value
    End Set
End Property

''' <summary>
''' The runtime type of the stored object, or Nothing when none is held.
''' </summary>
Public ReadOnly Property ObType() As Type
    Get
            Try
                If Me.mobj Is Nothing Then
                    ObType = Nothing
                Else
                    ObType = Me.mobj.GetType
                End If
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Get
    End Property

    Public Property Key() As String
        Get
            Return Me.mstrKey
        End Get
        Set(ByVal Value As String)
            Try
                ' Only a real change raises KeyChanged, with the new key first. A fresh Neuron
                ' holds Nothing, which VB compares as equal to an empty string, so setting ""
                ' raises nothing. Setting "a" and then "b" raises KeyChanged("b", "a").
                If Me.mstrKey <> Value Then
                    Dim oldKey As String = Me.mstrKey
                    Me.mstrKey = Value
                    RaiseEvent KeyChanged(Value, oldKey)
                End If
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
    End Set
End Property

''' <summary>
''' Passes through the stored object's text, or Nothing when no object is held.
''' </summary>
Public Overrides Function ToString() As String
    Try
        If Me.mobj Is Nothing Then
            Return Nothing
        Else
            Return Me.mobj.ToString
        End If
    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function
#End Region

#Region "Methods"
''' <summary>
''' Routes errors the same way as Cortex.RaiseException, but logs under the Neuron source name.
''' </summary>
Protected Sub RaiseException(ByVal ex As Exception)

    Try
        ValreRa.NetzFrame.Syztem.Xception.Handler(ex)
    Catch xx As Exception
        EventLog.WriteEntry("ValreRa.NetzFrame.Data.Memory.Neuron", xx.Message, EventLogEntryType.Error)
    End Try

End Sub
#End Region

#Region "Vars"
Private mobj As Object
Private mstrKey As String
#End Region

End Class

<Serializable()> _
Public Class NeuronSelect

    Inherits Neuron

#Region "Init"
Public Sub New()
End Sub
#End Region

#Region "Properties"
''' <summary>
''' Defaults to False; CortexSelect.NextSelected returns only entries where this is True.
''' </summary>
Public Property Selected() As Boolean
        Get
            Return Me.mbooSelected
        End Get
        Set(ByVal Value As Boolean)
            Me.mbooSelected = Value
        End Set
    End Property
#End Region

#Region "Vars"

    Private mbooSelected As Boolean
#End Region

End Class
