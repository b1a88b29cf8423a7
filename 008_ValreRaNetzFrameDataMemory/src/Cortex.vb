' Keeps objects in a Hashtable under string keys, each wrapped in a Neuron, and walks them in a
' chosen key order with a shared cursor. KeyList rebuilds and sorts a snapshot of the keys on
' every read. NextItem and EOC index that snapshot with mintIndex, so callers call GoTop and then
' alternate EOC and NextItem. CortexSelect stores NeuronSelect entries and walks only those whose
' Selected flag is set. Most members pass caught errors to RaiseException instead of throwing them
' to the caller.
Option Explicit On
Option Strict On

Imports System.Collections
Imports ValreRa.NetzFrame.Syztem


<Serializable()> _
Public Class Cortex

#Region "Events"
    ''' <summary>
    ''' Raised by AKeyChanged when a stored Neuron reports a new key; the Hashtable entry stays
    ''' under its old key.
    ''' </summary>
    Public Event ItemKeyChanged(ByVal Newz As String, ByVal Old As String)
''' <summary>
''' Raised when the Item setter replaces an entry under a key that already exists.
''' </summary>
Public Event NeuronStomp(ByVal Key As String)
#End Region

#Region "Public Enums"
<Serializable()> _
Public Enum SortType
    ''' <summary>
    ''' The default for a Cortex built with the parameterless constructor; keys then come back in
    ''' Hashtable order.
    ''' </summary>
    None = 0
    Ascending = 1
    Decending = 2
    ''' <summary>
    ''' The names that callers give to the ascending order of keys.
    ''' </summary>
    SortedByKey = Ascending
    Forward = Ascending
    Type = Ascending
End Enum
#End Region

#Region "Init"
Public Sub New()
End Sub

''' <summary>
''' The chosen order applies to every later KeyList read, and so to NextItem, KeyExists and the
''' numbering in Add(Ob).
''' </summary>
Public Sub New(ByVal KeyListSort As SortType)
    Try
            menuSortType = KeyListSort
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
End Sub
#End Region

#Region "Properties"

''' <summary>
''' Returns the stored object itself, not its Neuron. A missing key makes Item return Nothing, and
''' reading Ob from that fails into RaiseException.
''' </summary>
Default Public ReadOnly Property Value(ByVal Key As String, Optional ByVal ReportError As Boolean = True) As Object
    Get
            Try
                Value = Me.Item(Key).Ob
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
    End Get
    End Property

Public ReadOnly Property Count() As Integer
    Get
            Try
                If Not Me.mhtStem.Keys Is Nothing Then
                    Return Me.mhtStem.Keys.Count
                End If
            Catch ex As Exception
                ' If the handler returns, the getter falls through and yields 0.
                Me.RaiseException(ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gets the Neuron under Key, or Nothing when the key is absent. Setting an existing key swaps
    ''' the Neuron and raises NeuronStomp. Setting a new key also subscribes this Cortex to the
    ''' Neuron's KeyChanged, so renames reach ItemKeyChanged.
    ''' </summary>
    Public Property Item(ByVal Key As String) As Neuron
        Get
            Dim nurn As Neuron
            Try
                If Not Me.mhtStem.Keys Is Nothing Then
                    nurn = CType(Me.mhtStem.Item(Key), Neuron)
                End If
            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
            Return nurn

        End Get
        Set(ByVal Value As Neuron)

            Try
                If Me.mhtStem.ContainsKey(Key) Then

                    Me.mhtStem.Item(Key) = Value

                    RaiseEvent NeuronStomp(Key)

                Else

                    AddHandler Value.KeyChanged, AddressOf Me.AKeyChanged
                    Me.mhtStem.Add(Key, Value)

                End If

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Takes effect at the next KeyList read and does not move the cursor.
    ''' </summary>
    Public WriteOnly Property Sort() As SortType
        Set(ByVal Value As SortType)
            Me.menuSortType = Value
        End Set
    End Property

    ''' <summary>
    ''' True when the Cortex is empty or the cursor has passed the last key. With 3 entries,
    ''' mintIndex 3 gives True and 2 gives False.
    ''' </summary>
    Public Overridable ReadOnly Property EOC() As Boolean
        Get

            Dim lngKeyCount As Long

            Try

                lngKeyCount = Me.Count

                If lngKeyCount = 0 Then Return True

                Return CBool(IIf(Me.mintIndex >= lngKeyCount, True, False))

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try
        End Get
    End Property

''' <summary>
''' Returns the entry at the cursor in the current key order and advances by one. KeyList is rebuilt
''' on each call, so adding or removing entries mid-walk shifts which key each index names.
''' </summary>
Public Overridable Function NextItem() As Neuron

        Dim Nurn As Neuron
        Dim strKey As String
        Try

            If Not Me.mhtStem.Keys Is Nothing Then

                strKey = Me.KeyList(Me.mintIndex)
                Nurn = Me.Item(strKey)
                Me.mintIndex += 1
                Return Nurn

            End If

        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Function

''' <summary>
''' Resets the cursor shared by NextItem, EOC and CortexSelect.NextSelected; Clear and Remove leave
''' it unchanged.
''' </summary>
Public Sub GoTop()
    Me.mintIndex = 0
End Sub

''' <summary>
''' Attached in the Item setters; it only forwards the new and old key outward.
''' </summary>
Protected Sub AKeyChanged(ByVal Newz As String, ByVal Old As String)
    Try
            RaiseEvent ItemKeyChanged(Newz, Old)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

''' <summary>
''' Copies the keys into a new array sized by Count, so an empty Cortex yields a zero-length array.
''' The array is then ordered through Sortz, and the result is kept in marrKeyList for subclasses.
''' </summary>
Public ReadOnly Property KeyList() As String()
    Get

            Dim arrKeys() As String

            Try

                If Not Me.mhtStem.Keys Is Nothing Then

                    ReDim arrKeys(Me.mhtStem.Count - 1)

                    Me.mhtStem.Keys.CopyTo(arrKeys, 0)
                    Me.marrKeyList = Me.Sortz(arrKeys)

                    Return Me.marrKeyList

                End If

            Catch ex As Exception
                Me.RaiseException(ex)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Scans the sorted key snapshot one key at a time, so the cost grows with the entry count on
    ''' top of the sort done by KeyList.
    ''' </summary>
    Public Function KeyExists(ByVal Key As String) As Boolean

        Dim str As String()
        Dim s As String

        Try

            If Not Me.mhtStem.Keys Is Nothing Then

                If Me.Count < 1 Then Return False

                str = Me.KeyList

                For Each s In str
                    If s = Key Then Return True
                Next

                Return False

            End If

            Return False

        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' True only when the key exists and its Neuron holds an object; a stored Nothing gives False.
    ''' </summary>
    Public Function ObExists(ByVal Key As String) As Boolean

        Try
            If Me.KeyExists(Key) Then
                Return CBool(IIf(Me.Item(Key).Ob Is Nothing, False, True))
            Else
                Return False
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Function
#End Region

#Region "Methods"
''' <summary>
''' Ascending sorts the given array in place and returns it. Decending sorts ascending, then returns
''' a reversed copy: {"b","a","c"} becomes {"a","b","c"}, then {"c","b","a"}.
''' </summary>
Private Function Sortz(ByVal KeyList As String()) As String()
    Try
        Select Case Me.menuSortType
            Case SortType.Ascending
                Array.Sort(KeyList)
                Return KeyList
            Case SortType.Decending
                Array.Sort(KeyList)
                Return Me.FlipArr(KeyList)
            Case SortType.None
                Return KeyList
        End Select
    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function

''' <summary>
''' Builds a new array of the same size in which position i takes Arr(iMax - i). With iMax 2, tmp(0)
''' is Arr(2) and tmp(2) is Arr(0). A zero-length array gives iMax -1 and an empty result.
''' </summary>
Private Function FlipArr(ByVal Arr As String()) As String()
    Dim tmp((Arr.GetUpperBound(0))) As String
    Dim i, iMax As Integer

    Try

        iMax = Arr.GetUpperBound(0)

        For i = 0 To iMax
            tmp(i) = Arr(iMax - i)
        Next

        Return tmp

    Catch ex As Exception
        Me.RaiseException(ex)
    End Try

End Function

''' <summary>
''' Wraps Ob in a new Neuron whose Key matches the table key. Hashtable.Add throws on a duplicate or
''' Nothing key; the error goes to RaiseException and the call returns False.
''' </summary>
Public Overridable Function Add(ByVal Key As String, ByVal Ob As Object) As Boolean
    Try
        Dim nurn As New Neuron
        nurn.Key = Key
        nurn.Ob = Ob
        Me.mhtStem.Add(Key, nurn)
        Return True
    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function

Public Overridable Function Add(ByVal Ob As Object) As Boolean
    Try

        ' The generated key is the current entry count as text. With three entries it is "3".
        ' If that key already exists, the next free number is taken.
        Dim kz As String = CStr(Me.KeyList.Length)
        While Me.mhtStem.ContainsKey(kz)
            kz = CStr(CInt(kz) + 1)
        End While

        ' Stored through the keyed Add, so a subclass stores its own kind of entry.
        Return Me.Add(kz, Ob)

    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function

''' <summary>
''' With the flag set, an existing entry is removed first so the keyed Add succeeds. With the flag
''' clear, a duplicate key fails inside that Add.
''' </summary>
Public Overridable Function Add(ByVal Key As String, ByVal Ob As Object, ByVal OverWriteObIfKeyExists As Boolean) As Boolean
    Try
        If OverWriteObIfKeyExists AndAlso Me.KeyExists(Key) Then Me.Remove(Key)

        ' Stored through the keyed Add, so a subclass stores its own kind of entry.
        Return Me.Add(Key, Ob)

    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function

''' <summary>
''' Hashtable.Remove ignores an absent key, so this returns True whether or not Key was stored.
''' </summary>
Public Function Remove(ByVal Key As String) As Boolean
    Try
        If Not Me.mhtStem.Keys Is Nothing Then
            Me.mhtStem.Remove(Key)
            Return True
        Else
            Return False
        End If

    Catch ex As Exception
        Me.RaiseException(ex)
    End Try

End Function

''' <summary>
''' Empties the table but leaves mintIndex and marrKeyList as they were.
''' </summary>
Public Sub Clear()
    Try
        Me.mhtStem.Clear()
    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Sub

''' <summary>
''' Hands each caught error to the shared Xception.Handler. If that handler itself throws, its
''' message is written to the Windows event log under this class's source name.
''' </summary>
Protected Sub RaiseException(ByVal ex As Exception)

    Try
        ValreRa.NetzFrame.Syztem.Xception.Handler(ex)
    Catch xx As Exception
        EventLog.WriteEntry("ValreRa.NetzFrame.Data.Memory.Cortex", xx.Message, EventLogEntryType.Error)
    End Try

End Sub

#End Region

#Region "Vars"
''' <summary>
''' Holds all entries; through Add, each is keyed by the same string stored in its Neuron's Key.
''' </summary>
Protected mhtStem As New Hashtable
Private menuSortType As SortType
''' <summary>
''' The last snapshot built by KeyList; CortexSelect.NextSelected reads it right after refreshing
''' it.
''' </summary>
Protected marrKeyList() As String
''' <summary>
''' Zero-based position in the key list for the next read.
''' </summary>
Protected mintIndex As Integer
#End Region


End Class

''' <summary>
''' A Cortex whose entries are NeuronSelect, with a walk that skips entries whose Selected flag is
''' False.
''' </summary>
<Serializable()> _
Public Class CortexSelect

Inherits Cortex

#Region "Events"
''' <summary>
''' Raised by the shadowing Item setter in place of NeuronStomp when a key is replaced.
''' </summary>
Public Event NeuronSelectStomp(ByVal Key As String)
#End Region

#Region "Init"
''' <summary>
''' The base parameterless constructor runs first; the order is then set through the base Sort
''' property.
''' </summary>
Public Sub New(ByVal KeyListSort As Cortex.SortType)
    Try
            MyBase.Sort = KeyListSort
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Properties"
''' <summary>
''' Storing NeuronSelect lets the shadowing Item cast succeed. Only this Add overload is
''' overridden; the others store through it.
''' </summary>
Public Overrides Function Add(ByVal Key As String, ByVal Ob As Object) As Boolean
    Try
        Dim nurn As New NeuronSelect
        nurn.Key = Key
        nurn.Ob = Ob
        Me.mhtStem.Add(Key, nurn)
        Return True
    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function

''' <summary>
''' Returns the next selected entry and leaves the cursor just past it. The key is read from a fresh
''' KeyList and then again from marrKeyList at the same index, which that read has just refreshed.
''' </summary>
Public Function NextSelected() As NeuronSelect
    Try
        ' The scan starts at the cursor, so each call goes on from the last entry returned.
        While MyBase.EOC = False
            If Me.Item(MyBase.KeyList(Me.mintIndex)).Selected Then
                NextSelected = Me.Item(Me.marrKeyList(Me.mintIndex))
                Me.mintIndex += 1
                Exit Function
            Else
                Me.mintIndex += 1
            End If
        End While
        ' Reached when the scan runs out, with the cursor now equal to Count.
        NextSelected = Nothing
    Catch ex As Exception
        Me.RaiseException(ex)
    End Try
End Function

''' <summary>
''' Shadows the base EOC by probing ahead. With keys a, b and c, only c selected and the cursor at
''' 0, the probe leaves the cursor at 2 and returns False. With none selected, the cursor ends at 3
''' and the result is True.
''' </summary>
Public Overloads ReadOnly Property EOC() As Boolean
    Get
        Try
            ' Probing moves the cursor from where it stands. When a selected entry is found, the
            ' cursor steps back by one so it sits on that entry.
            If CBool(MyBase.EOC) = False Then
                If Me.NextSelected() Is Nothing Then
                    EOC = True
                Else
                    Me.mintIndex -= 1
                End If
            Else
                EOC = True
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Get
End Property

''' <summary>
''' Builds a new plain Cortex with SortType None, holding the Key and Ob of each selected entry. The
''' copies are new Neuron objects without a Selected flag, and the walk leaves this cursor at the
''' end.
''' </summary>
Public ReadOnly Property AllSelected() As Cortex
    Get
        Try
            Dim Cortex As New Cortex
            Me.GoTop()
            While Me.EOC = False
                Dim nurn As New Neuron
                nurn = Me.NextSelected
                Cortex.Add(nurn.Key, nurn.Ob)
            End While
            Return Cortex
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Get
End Property

''' <summary>
''' Gets the entry cast to NeuronSelect, or Nothing for an absent key. The setter mirrors the base
''' one but raises NeuronSelectStomp on replace.
''' </summary>
Default Public Shadows Property Item(ByVal Key As String) As NeuronSelect
    Get
        Try
            Return CType(Me.mhtStem.Item(Key), NeuronSelect)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Get
    Set(ByVal Value As NeuronSelect)

        Try
            If Me.mhtStem.ContainsKey(Key) Then
                Me.mhtStem.Item(Key) = Value
                RaiseEvent NeuronSelectStomp(Key)
            Else
                AddHandler Value.KeyChanged, AddressOf Me.AKeyChanged
                Me.mhtStem.Add(Key, Value)
            End If
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Set
End Property
#End Region

#Region "Vars"
Private mbooSelected As Boolean
#End Region

End Class
