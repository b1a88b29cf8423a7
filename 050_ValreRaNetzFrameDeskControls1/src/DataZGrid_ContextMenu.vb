' Provides the context menu for DataZGrid, with a single Delete Row item on Ctrl+D that raises
' Delete_Row for the grid to act on. The menu shows the hand cursor on popup and restores the
' default cursor when disposed, and it routes errors the way the grid does.
Imports System.Windows.Forms
Imports System.Xml.Serialization

<Serializable()> Public Class DataZGrid_ContextMenu
    Inherits System.Windows.Forms.ContextMenu

    Public Event Delete_Row()

    Public Sub New()
        MyBase.New()

        Try
            Me.MenuItems.Add(New ValreRa.NetzFrame.Desk.Controls0.IconMenuItem("ValreRa.NetzFrame.Desk.Controls.WindowsXPStyle16X16_Icons", "6.ico", "Delete Row", AddressOf DeleteRow, Shortcut.CtrlD))

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Click callback of the menu item; it deletes nothing itself and only raises Delete_Row.
    ''' </summary>
    Private Sub DeleteRow(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RaiseEvent Delete_Row()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub DataZGrid_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Popup

        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub DataZGrid_ContextMenu_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' If the framework handler throws, its message is logged under this class's name instead.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal ex As Exception)
        Try
            ValreRa.NetzFrame.Syztem.Xception.Handler(ex)
        Catch ex1 As Exception
            EventLog.WriteEntry("ValreRa.NetzFrame.Desk.Controls1.DataZGrid_ContextMenu", ex1.Message, EventLogEntryType.Error)
        End Try
    End Sub

End Class
