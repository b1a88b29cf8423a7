' Provides a right-click editing menu with Undo, Cut, Copy, Paste, Delete and Select All, each an
' icon item with its keyboard shortcut, grouped by two separators. The menu does no editing
' itself: each item's click goes to a private handler that re-raises a matching public event, so
' the owning control must handle those events to act on its text. The constructor must call
' InitializeComponent before the items are added, so that the component container exists for
' Dispose. The cursor changes when the menu pops up and again when it is disposed.
Imports ValreRa.NetzFrame.Memory
Imports ValreRa.NetzFrame.Data.HardDrive

#Region "EditContextMenu Menu Item"

<Serializable()> Public Class EditContextMenu
    Inherits System.Windows.Forms.ContextMenu

#Region "Events"

    ''' <summary>
    ''' Each event passes on the sender and arguments from the item's click unchanged, so handlers
    ''' can tell which item fired.
    ''' </summary>
    Public Event Delete_Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Paste_Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Undo_Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectAll_Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Copy_Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Cut_Click(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Inicialization"

    Public Sub New()
        MyBase.new()
        InitializeComponent()
        ' All items load their icon from the same resource name plus a file name; the label's
        ' ampersand marks the access key, and the Shortcut value is the key combination shown
        ' beside it.
        MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "8.ico", "&Undo", AddressOf Undo_Click_, Shortcut.CtrlZ))
        ' A text of "-" makes Windows Forms draw a separator line instead of a clickable item,
        ' here between Undo and the clipboard commands.
        MenuItems.Add("-")
        MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "3.ico", "Cu&t", AddressOf Cut_Click_, Shortcut.CtrlX))
        MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "4.ico", "&Copy", AddressOf Copy_Click_, Shortcut.CtrlC))
        MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "5.ico", "&Paste", AddressOf Paste_Click_, Shortcut.CtrlV))
        MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "6.ico", "&Delete", AddressOf Delete_Click_, Shortcut.Del))
        MenuItems.Add("-")
        MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "30.ico", "Select &All", AddressOf SelectAll_Click_, Shortcut.CtrlA))
    End Sub

    ''' <summary>
    ''' The container is disposed only on an explicit Dispose (disposing True), not during
    ''' finalization; the base Dispose runs in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each of these six handlers is wired by AddressOf in the constructor, and its only job is to
    ''' forward the click as the public event.
    ''' </summary>
    Private Sub Cut_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Cut_Click(sender, e)
    End Sub

    Private Sub Copy_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Copy_Click(sender, e)
    End Sub

    Private Sub Paste_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Paste_Click(sender, e)
    End Sub

    Private Sub SelectAll_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent SelectAll_Click(sender, e)
    End Sub

    Private Sub Delete_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Delete_Click(sender, e)
    End Sub

    Private Sub Undo_Click_(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Undo_Click(sender, e)
    End Sub

#End Region

#Region "Auto Generated Component Designer Code "

    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

#Region "Events Add Remove"

    ''' <summary>
    ''' Cursor.Current sets the cursor for the current thread, here a hand while the menu is open.
    ''' </summary>
    Private Sub EditContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Popup
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Setting the text cursor here happens only on disposal, not when the menu closes.
    ''' </summary>
    Private Sub EditContextMenu_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        Cursor.Current = Cursors.IBeam
    End Sub

#End Region

End Class

#End Region
