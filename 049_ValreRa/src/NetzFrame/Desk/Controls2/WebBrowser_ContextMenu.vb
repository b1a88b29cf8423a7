' Provides a context menu of browser navigation commands and turns each menu click into a named
' event. The constructor adds six icon items and one separator, and wires each item to a private
' handler. Each handler re-raises its own event with the original sender and arguments, so owners
' subscribe to events such as GoBack rather than to menu items. Separate Popup and Disposed
' handlers change the application cursor.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.Resources
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports Microsoft.Win32

Imports ValreRa.NetzFrame.Desk.Controls

#End Region

#Region " WebBrowser ContextMenu "

Namespace NetzFrame.Desk.Controls2

<Serializable()> _
Public Class WebBrowser_ContextMenu : Inherits ContextMenu

#Region " Delegates "

  Public Delegate Sub RefreshEventHandler(ByVal sender As Object, ByVal e As EventArgs)
  Public Delegate Sub StopLoadEventHandler(ByVal sender As Object, ByVal e As EventArgs)
  Public Delegate Sub GoBackEventHandler(ByVal sender As Object, ByVal e As EventArgs)
  Public Delegate Sub GoForwardEventHandler(ByVal sender As Object, ByVal e As EventArgs)
  Public Delegate Sub GoHomeEventHandler(ByVal sender As Object, ByVal e As EventArgs)
  Public Delegate Sub GoFirstEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Events "

  ''' <summary>
  ''' Each event is raised only by its matching menu handler below. When nothing has subscribed,
  ''' RaiseEvent does nothing and the click has no effect.
  ''' </summary>
  Public Event Refresh As RefreshEventHandler
  Public Event StopLoad As StopLoadEventHandler
  Public Event GoBack As GoBackEventHandler
  Public Event GoForward As GoForwardEventHandler
  Public Event GoHome As GoHomeEventHandler
  Public Event GoFirst As GoFirstEventHandler

#End Region

#Region " Components "
    
  ''' <summary>
  ''' Created in InitializeComponent and nothing here adds to it, but Dispose releases whatever the
  ''' container holds.
  ''' </summary>
  Private components As System.ComponentModel.IContainer

#Region " InitializeComponent(If Needed)"

  ''' <summary>
  ''' Components are released only on explicit disposal (disposing is True), not during
  ''' finalization. The base call runs last; for a Component it raises Disposed, which triggers the
  ''' cursor reset below.
  ''' </summary>
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
  End Sub

#End Region

#End Region

#Region " Methods "

  ''' <summary>
  ''' Items are added in display order: Go First at index 0, the separator at 4 and Stop at 6. Any
  ''' code that finds items by position depends on this order.
  ''' </summary>
  Public Sub New()

    MyBase.New()

    '- Initialize Components (If Needed)
    InitializeComponent()

#Region " Menu Items "

    '- Menu Items
    '- Go First
    MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Browsers.WindowsXPStyle16X16_Icons", "33.ico", "Go F&irst", AddressOf Go_First, Shortcut.CtrlI))
    '- Go Home
    MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Browsers.WindowsXPStyle16X16_Icons", "23.ico", "Go &Home", AddressOf Go_Home, Shortcut.CtrlH))
    '- Go Forward
    MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Browsers.WindowsXPStyle16X16_Icons", "18.ico", "Go &Forward", AddressOf Go_Forward, Shortcut.CtrlF))
    '- Go Back
    MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Browsers.WindowsXPStyle16X16_Icons", "17.ico", "Go &Back", AddressOf Go_Back, Shortcut.CtrlB))
    '- Seperator
    MenuItems.Add("-")
    '- Refresh
    MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Browsers.WindowsXPStyle16X16_Icons", "7.ico", "Refresh", AddressOf Refresh_, Shortcut.F5))
    '- Stop
    MenuItems.Add(New IconMenuItem("ValreRa.NetzFrame.Desk.Browsers.WindowsXPStyle16X16_Icons", "21.ico", "Stop", AddressOf Stop_Load, Shortcut.Del))

#End Region

  End Sub

#Region " Menu Handlers "

  ''' <summary>
  ''' The sender passed on is the clicked menu item, not this menu.
  ''' </summary>
  Private Sub Go_First(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent GoFirst(sender, e)
  End Sub

  Private Sub Go_Home(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent GoHome(sender, e)
  End Sub

  Private Sub Go_Forward(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent GoForward(sender, e)
  End Sub

  Private Sub Go_Back(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent GoBack(sender, e)
  End Sub

  Private Sub Refresh_(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent Refresh(sender, e)
  End Sub

  Private Sub Stop_Load(ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent StopLoad(sender, e)
  End Sub

#End Region

#Region " Cursor "

  ''' <summary>
  ''' Cursor.Current applies to the whole application. The hand cursor set here goes back to the
  ''' default only in the Disposed handler, not when the menu closes.
  ''' </summary>
  Private Sub WebBrowser_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Popup
    Cursor.Current = Cursors.Hand
  End Sub

  Private Sub WebBrowser_ContextMenu_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
    Cursor.Current = Cursors.Default
  End Sub

#End Region

#End Region

End Class

End Namespace

#End Region
