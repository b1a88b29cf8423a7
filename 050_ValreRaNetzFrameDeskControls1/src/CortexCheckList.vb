' Wraps a checked list box in a user control whose rows mirror the keys held in a Cortex store.
' Add, Remove and the Cortex setter change the store, and then PopTool rebuilds every row from the
' store's KeyList, carrying check marks across by key. The toolbar buttons re-sort the rows or
' check and uncheck all of them. Marks made by the user or by _Check surface as ItemChecked and
' ItemUnchecked events, while Check and UnCheck clear the selection so they raise neither. Key,
' arrow and left-click events report the selected key, and each Catch block passes its exception
' to RaiseException.
Option Explicit On
Option Strict On
Imports ValreRa.NetzFrame.Data
<Serializable()> _
Partial Public Class CortexCheckList
Inherits ValreRa.NetzFrame.Desk.Controls0.UserControlZ

Public Enum SortType
    None = 0
    Ascending = 1
    Decending = 2
End Enum

#Region " Events "
Public Event ItemChecked(ByVal Key As String)
Public Event ItemUnchecked(ByVal Key As String)
Public Event LeftClicked(ByVal Key As String)
Public Event DownArrowPressed(ByVal Key As String)
Public Event UpArrowPressed(ByVal Key As String)
#End Region

#Region " Declarations "
Private mobjCortex As New Data.Memory.Cortex
Private larrCheckedItems() As String
#End Region

#Region " Constructors "
Public Sub New()
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    'Add any initialization after the InitializeComponent() call

End Sub

Public Sub New(ByVal CallerAssemblyLocation As String)
    MyBase.New(CallerAssemblyLocation)
    'This call is required by the Windows Form Designer.
    Try
        InitializeComponent()
    Catch X As Exception : RaiseException(X)
    End Try
    'Add any initialization after the InitializeComponent() call


End Sub
#End Region

#Region " Load "
''' <summary>
''' Tags bind each toolbar button to a case in ToolBar1_ButtonClick. A button left without a tag
''' matches no case there and does nothing.
''' </summary>
Private Sub CortexCheckList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
        Me.ToolBarButton1.Tag = "All"
        Me.ToolBarButton2.Tag = "None"
        Me.ToolBarButton4.Tag = "Up"
        Me.ToolBarButton5.Tag = "Down"

        Me.ToolBarButton1.ToolTipText = "Check All"
        Me.ToolBarButton2.ToolTipText = "Uncheck All"
        Me.ToolBarButton4.ToolTipText = "Sort Ascending"
        Me.ToolBarButton5.ToolTipText = "Sort Descending"


    Catch X As Exception
        RaiseException(X)
    End Try
End Sub
#End Region


#Region " Properties "

Public Property CheckOnClick() As Boolean
    Get
        Return Me.CheckedListBox1.CheckOnClick
    End Get
    Set(ByVal Value As Boolean)
        Me.CheckedListBox1.CheckOnClick = Value
    End Set
End Property

''' <summary>
''' Returns the text of the selected row, or an empty string when no row is selected. KeyUp and
''' MouseUp pass this value with their events.
''' </summary>
Public ReadOnly Property KeySelected() As String
    Get
        Try
            If Me.CheckedListBox1.SelectedIndex > -1 Then
                Return CStr(Me.CheckedListBox1.Items.Item(Me.CheckedListBox1.SelectedIndex))
            Else
                Return ""
            End If
        Catch X As Exception : RaiseException(X)
        End Try
    End Get
End Property

Public Property BoxText() As String
    Get
        Return Me.GroupBox1.Text
    End Get
    Set(ByVal Value As String)
        Me.GroupBox1.Text = Value
    End Set
End Property

''' <summary>
''' Replacing the store rebuilds the list in ascending order and keeps marks on keys that were
''' checked before. Assigning Nothing stores it without rebuilding, so the old rows stay.
''' </summary>
Public WriteOnly Property Cortex() As Data.Memory.Cortex
    Set(ByVal Value As Data.Memory.Cortex)
        Try
            mobjCortex = Value
            If Not Value Is Nothing Then
                Me.PopTool(True)
            End If
        Catch X As Exception : RaiseException(X)
        End Try
    End Set
End Property

''' <summary>
''' Copies the checked rows' text into a new array sized from the count. It returns Nothing when
''' nothing is checked, so callers such as IsChecked must allow for Nothing.
''' </summary>
Public ReadOnly Property CheckedItems() As String()
    Get
        Try
            Dim larrCount As Integer
            larrCount = Me.CheckedListBox1.CheckedItems.Count - 1

            If larrCount < 0 Then Return Nothing

            Dim larrCheckedItems(larrCount) As String
            Dim liCounter As Integer

            For liCounter = 0 To larrCount
                larrCheckedItems(liCounter) = CStr(Me.CheckedListBox1.CheckedItems.Item(liCounter))

            Next

            Return larrCheckedItems
        Catch x As Exception : RaiseException(x)
        End Try
    End Get
End Property

#End Region

#Region " Methods "
''' <summary>
''' Acts only when the store holds keys. It selects the first row and moves the store to its first
''' entry, so both point at the top.
''' </summary>
Public Sub SetSelectToTop()
    Try
        If mobjCortex.Count > 0 Then
            Me.CheckedListBox1.SetSelected(0, True)
            mobjCortex.GoTop()
        End If
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Stores the key with a placeholder object and rebuilds the list in descending order, so adding
''' also drops any ascending order the toolbar set.
''' </summary>
Public Sub Add(ByVal Key As String)
    Try
        mobjCortex.Add(Key, New Object)
        PopTool(False)
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Uses the same descending rebuild as Add. Marks on the remaining keys survive because PopTool
''' reads them before clearing the rows.
''' </summary>
Public Sub Remove(ByVal Key As String)
    Try
        mobjCortex.Remove(Key)
        PopTool(False)
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Scans rows in order and selects the first whose text equals Key. On a miss it selects row 0 and
''' then deselects it, leaving no selection, and raises a "Not found." message. An empty list
''' returns False with no message.
''' </summary>
Public Function Find(ByVal Key As String) As Boolean
    Try
        Dim larrCount As Integer
        Dim liCounter As Integer
        Dim lstrKey As String
        Dim lbFound As Boolean

        larrCount = Me.CheckedListBox1.Items.Count - 1

        If larrCount < 0 Then Return False

        Me.CheckedListBox1.BeginUpdate()

        For liCounter = 0 To larrCount
            lstrKey = CStr(Me.CheckedListBox1.Items.Item(liCounter).ToString)

            If lstrKey = Key Then lbFound = True
            If lbFound Then
                Me.CheckedListBox1.SelectedIndex = liCounter
                Exit For
            End If
        Next
        If Not lbFound Then
            Me.CheckedListBox1.SelectedIndex = 0
            Me.CheckedListBox1.SetSelected(0, False)
            RaiseMessage("Not found.")
        End If

        Me.CheckedListBox1.EndUpdate()

        Return lbFound

    Catch x As Exception : RaiseException(x)
    End Try
End Function


''' <summary>
''' Marks only the first row matching Key, then restores the previous selection. It returns quietly
''' when the list is empty or the key is absent.
''' </summary>
Public Sub Check(ByVal Key As String)
    Try
        Dim liSelectedIndex As Integer = Me.CheckedListBox1.SelectedIndex
        Dim larrCount As Integer = Me.CheckedListBox1.Items.Count - 1
        Dim liCounter As Integer
        Dim lstrKey As String

        If larrCount < 0 Then Exit Sub

        Me.CheckedListBox1.BeginUpdate()

        For liCounter = 0 To larrCount
            lstrKey = CStr(Me.CheckedListBox1.Items.Item(liCounter))

            If lstrKey = Key Then
                ' With no row selected, the ItemCheck handler reports nothing for this mark.
                Me.CheckedListBox1.SelectedIndex = -1
                Me.CheckedListBox1.SetItemChecked(liCounter, True)
                Exit For
            End If
        Next
        Me.CheckedListBox1.SelectedIndex = liSelectedIndex

        Me.CheckedListBox1.EndUpdate()
    Catch x As Exception : RaiseException(x)
    End Try
End Sub

''' <summary>
''' Mirrors Check. The same cleared selection keeps the unmark from raising ItemUnchecked, and an
''' empty list leaves the loop with nothing to do.
''' </summary>
Public Sub UnCheck(ByVal Key As String)
    Try
        Dim liSelectedIndex As Integer = Me.CheckedListBox1.SelectedIndex
        Dim larrCount As Integer = Me.CheckedListBox1.Items.Count - 1
        Dim liCounter As Integer
        Dim lstrKey As String

        Me.CheckedListBox1.BeginUpdate()

        For liCounter = 0 To larrCount
            lstrKey = CStr(Me.CheckedListBox1.Items.Item(liCounter))

            If lstrKey = Key Then
                Me.CheckedListBox1.SelectedIndex = -1
                Me.CheckedListBox1.SetItemChecked(liCounter, False)
                Exit For
            End If
        Next
        Me.CheckedListBox1.SelectedIndex = liSelectedIndex

        Me.CheckedListBox1.EndUpdate()
    Catch x As Exception : RaiseException(x)
    End Try
End Sub
#End Region

#Region " Routines "

''' <summary>
''' Reads the current marks before clearing, because Items.Clear drops them. For example, with "b"
''' checked and KeyList returning {"c", "", "b", "a"}, the rows become c, b (checked), a, and the
''' empty key adds no row.
''' </summary>
Private Function PopTool(ByVal Ascending As Boolean) As Boolean
    Try
        Dim larrCheckItems() As String = Me.CheckedItems
        Dim larrKeyList() As String

        Select Case Ascending
            Case True
                mobjCortex.Sort = Data.Memory.Cortex.SortType.Ascending
            Case False
                mobjCortex.Sort = Data.Memory.Cortex.SortType.Decending
        End Select

        larrKeyList = mobjCortex.KeyList

        Me.CheckedListBox1.BeginUpdate()
        Me.CheckedListBox1.Items.Clear()

        Dim larrCount As Integer = larrKeyList.GetUpperBound(0)
        Dim liCounter As Integer
        For liCounter = 0 To larrCount
            If larrKeyList(liCounter) <> "" Then
                Me.CheckedListBox1.Items.Add(larrKeyList(liCounter), Me.IsChecked(larrKeyList(liCounter), larrCheckItems))
            End If
        Next

        Me.CheckedListBox1.EndUpdate()
    Catch x As Exception : RaiseException(x)
    End Try

End Function

''' <summary>
''' Runs a linear, exact-match search of the saved marks. A Nothing list, as CheckedItems gives when
''' nothing is checked, means unchecked.
''' </summary>
Private Function IsChecked(ByVal This As String, ByVal CheckedList() As String) As Boolean
    Try
        If CheckedList Is Nothing Then Return False
        Dim lstrCheckedItem As String
        For Each lstrCheckedItem In CheckedList
            If lstrCheckedItem = This Then
                Return True
            End If
        Next
        Return False
    Catch x As Exception : RaiseException(x)
    End Try

End Function

''' <summary>
''' Up rebuilds the rows ascending and Down rebuilds them descending. All and None set every row's
''' mark through _Check.
''' </summary>
Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
    Try
        Dim lstrTag As String = CStr(e.Button.Tag)

        Select Case lstrTag

            Case "All"
                _Check(True)
            Case "None"
                _Check(False)
            Case "Up"
                PopTool(True)
            Case "Down"
                PopTool(False)
        End Select
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Selects each row before setting its mark, so the ItemCheck handler, which reads the selected
''' row, can report a change for that row. It then restores the selection that was in place before.
''' </summary>
Private Sub _Check(ByVal Onz As Boolean)
    Try
        Dim larrCount As Integer
        Dim liSelectedIndex As Integer
        Dim liCounter As Integer


        liSelectedIndex = Me.CheckedListBox1.SelectedIndex
        larrCount = Me.CheckedListBox1.Items.Count - 1

        Me.CheckedListBox1.BeginUpdate()

        For liCounter = 0 To larrCount
            Me.CheckedListBox1.SelectedIndex = liCounter
            Me.CheckedListBox1.SetItemChecked(liCounter, Onz)
        Next
        Me.CheckedListBox1.SelectedIndex = liSelectedIndex

        Me.CheckedListBox1.EndUpdate()

    Catch X As Exception : RaiseException(X)
    End Try
End Sub

#End Region

''' <summary>
''' Empties the rows and swaps in a fresh store without rebuilding. Marks are lost with the rows,
''' and a store passed in through Cortex is no longer referenced.
''' </summary>
Public Sub Reset()
    Try
        Me.CheckedListBox1.Items.Clear()
        mobjCortex = New Data.Memory.Cortex
    Catch x As Exception
        RaiseException(x)
    End Try
End Sub

''' <summary>
''' Windows Forms raises ItemCheck before the new state is applied, so CheckedItems still shows the
''' old state, and a selected key not yet checked means the change is a check. For example,
''' selecting unchecked "a" and ticking it raises ItemChecked("a"). The key comes from the selected
''' row rather than e.Index, so with no selection nothing is raised.
''' </summary>
Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
    Try
        If Me.CheckedListBox1.SelectedIndex > -1 Then
            Dim lstrKey As String = CStr(Me.CheckedListBox1.Items.Item(Me.CheckedListBox1.SelectedIndex))
            If Not Me.CheckedListBox1.CheckedItems.Contains(lstrKey) Then
                RaiseEvent ItemChecked(lstrKey)
            Else
                RaiseEvent ItemUnchecked(lstrKey)
            End If
        End If
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Runs on key release, after the list has moved the selection, so each event carries the newly
''' selected key.
''' </summary>
Private Sub CheckedListBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckedListBox1.KeyUp
    Try

        If e.KeyCode = Keys.Down Then
            RaiseEvent DownArrowPressed(Me.KeySelected)
        End If
        If e.KeyCode = Keys.Up Then
            RaiseEvent UpArrowPressed(Me.KeySelected)
        End If
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Runs after a left click, and KeySelected gives the row the click selected, or an empty string if
''' there is none.
''' </summary>
Private Sub CheckedListBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox1.MouseUp
    Try
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RaiseEvent LeftClicked(Me.KeySelected)
        End If
    Catch X As Exception : RaiseException(X)
    End Try
End Sub

''' <summary>
''' Handles the base control's Exception event by handing the exception to Syztem.Xception.Handler.
''' </summary>
Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
    Syztem.Xception.Handler(Ex)
End Sub
End Class
