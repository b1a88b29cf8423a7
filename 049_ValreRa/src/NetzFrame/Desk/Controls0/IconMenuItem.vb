' Owner-drawn menu item that shows an icon from an embedded resource in a left margin and its
' text, with the shortcut, in the area to the right. The constructor loads the icon and sets owner
' drawing. The framework then calls OnMeasureItem and OnDrawItem, and both build the same string
' through GetRealText so the measured width matches what is drawn. The item owns its font and
' releases it in Dispose. Every handler catches errors and passes them to RaiseException.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports System.Reflection
Imports System.Resources


Namespace NetzFrame.Desk.Controls0
    ''' <summary>
    ''' The icon comes from the resources of the assembly that contains this class, not the
    ''' caller's, even though the caller supplies the resource name prefix.
    ''' </summary>
    <Serializable()> Public Class IconMenuItem
        Inherits MenuItem

        Private mobjIcon As Icon
        Private mobjFont As Font
#Region "~~~~~<Construction>~~~~~"

        '''' -----------------------------------------------------------
        ''''<summary>
        ''''  Create a new instance of the object
        ''''</summary>
        '''' -----------------------------------------------------------

        Public Sub New(ByVal ResourceFilePreFix As String, ByVal IconName As String, ByVal Text As String, ByVal Click As EventHandler, ByVal ShortCut As Shortcut)

            MyBase.New(Text, Click, ShortCut)
            Try
                Dim OidResources As ResourceManager = New ResourceManager(ResourceFilePreFix, [Assembly].GetExecutingAssembly())

                OwnerDraw = True
                mobjFont = New Font("Arial", 8)
                ' Runs after OwnerDraw and the font are set, so a missing resource still leaves a
                ' drawable item; a resource that is not an Icon makes the cast throw, and the
                ' error goes to RaiseException.
                mobjIcon = CType(OidResources.GetObject(IconName), Icon)

            Catch ex As Exception
                RaiseException(ex)


            End Try


        End Sub
#End Region

#Region "~~~~~<Properties>~~~~~"
        '''' -----------------------------------------------------------
        ''''<summary>
        ''''Icon displayed in margin
        ''''</summary>
        ''''<value>Icon Object< /value>
        '''' -----------------------------------------------------------
        Public Property Icon() As Icon
            Get
                Return mobjIcon
            End Get
            Set(ByVal Value As Icon)
                mobjIcon = Value
            End Set
        End Property
#End Region


#Region "~~~~~<Subs>~~~~~"
        Protected Overloads Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
            Dim objFormat As StringFormat
            Try
                objFormat = New StringFormat

                objFormat.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
                objFormat.SetTabStops(60, New Single() {0})
                MyBase.OnMeasureItem(e)

                ' The height is fixed at 22 to fit the icon drawn 2 px from the top; only the
                ' width depends on the text.
                e.ItemHeight = 22
                ' The 10000 px limit keeps the text on one line. For example, text measuring 87.4
                ' px gives CInt 87, plus 10, so the width is 97.
                e.ItemWidth = CInt(e.Graphics.MeasureString(GetRealText(), mobjFont, 10000, objFormat).Width) + 10
                objFormat.Dispose()
                objFormat = Nothing
            Catch ex As Exception
                RaiseException(ex)

            End Try
        End Sub

        Protected Overloads Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            'want to draw the margin with an icon if one is provided
            Dim objBrush As Brush
            Dim blnDisposeBrush As Boolean
            Dim objRectangle As Rectangle
            Dim objFormat As StringFormat
            Try
                MyBase.OnDrawItem(e)

                'Draw the button icon
                If Not mobjIcon Is Nothing Then e.Graphics.DrawIcon(mobjIcon, e.Bounds.Left + 2, e.Bounds.Top + 2)

                'Get a rectangle befitting anywhere but the icon guide
                objRectangle = e.Bounds
                ' Starts the fill 24 px right so it does not paint over the icon margin drawn
                ' above.
                objRectangle.X += 24

                If CBool(e.State And DrawItemState.Selected) Then
                    'Selected...highlight the item
                    objBrush = New LinearGradientBrush(objRectangle, SystemColors.Highlight, SystemColors.Control, LinearGradientMode.Horizontal)
                    ' Only the gradient brush created here belongs to this method;
                    ' SystemBrushes.Control is shared and must not be disposed, hence the flag.
                    blnDisposeBrush = True
                Else
                    'Not selected
                    objBrush = SystemBrushes.Control
                End If

                e.Graphics.FillRectangle(objBrush, objRectangle)
                If blnDisposeBrush Then objBrush.Dispose()
                objBrush = Nothing

                'Draw the text

                objFormat = New StringFormat
                objFormat.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
                objFormat.SetTabStops(60, New Single() {0})
                objBrush = New SolidBrush(e.ForeColor)
                ' Uses the same font and tab settings as OnMeasureItem so the text fits the
                ' measured width; the 25 px offset sits just past the icon margin.
                e.Graphics.DrawString(GetRealText(), mobjFont, objBrush, e.Bounds.Left + 25, e.Bounds.Top + 2, objFormat)
                objBrush.Dispose()
                objBrush = Nothing
                objFormat.Dispose()
                objFormat = Nothing

            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Private Function GetRealText() As String
            Dim strRealText As String
            'put the ShortCut in the YAH portion of the text
            Try
                strRealText = Text
                ' For example, Text "&Open" with Shortcut CtrlO becomes "&Open", a tab, then the
                ' Keys converter's text "Ctrl+O", which the tab stop moves into its own column.
                If ShowShortcut And Shortcut <> Shortcut.None Then
                    Dim currentShortcut As Keys = Me.Shortcut
                    strRealText &= Convert.ToChar(Keys.Tab) & TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(currentShortcut)
                End If
                Return strRealText
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Function

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The font is created in the constructor and belongs to this item, so it is released
            ' only on an explicit dispose.
            If disposing AndAlso Not mobjFont Is Nothing Then
                mobjFont.Dispose()
                mobjFont = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
#End Region

#Region "~~~~~<ErrorHandling>~~~~~"
        ''' <summary>
        ''' Sends the error to Xception.Handler. If the handler itself fails, its message goes to
        ''' the Windows event log, with this class's type name as the source.
        ''' </summary>
        Protected Shared Sub RaiseException(ByVal ex As Exception)
            Try
                Xception.Handler(ex)
            Catch Ex1 As Exception
                EventLog.WriteEntry(GetType(IconMenuItem).ToString, Ex1.Message, EventLogEntryType.Error)
            End Try
        End Sub
#End Region
    End Class
End Namespace
