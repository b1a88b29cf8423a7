' Extends a Windows Forms data grid so chosen columns are edited through overlaid controls.
' Editors are added hidden, with their column number in their name. When the current cell changes,
' the editor for that column is sized to the cell, loaded with its value, shown and focused, and
' all other editors are hidden. Text typed into an editor is written back to the current cell, and
' scrolling or clicking the grid hides every editor. AddColumns builds and binds a DataTable, and
' the context menu deletes the current row.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml.Serialization

<Serializable()> Public Class DataZGrid

    Public Event AddedControlTextChanged()
    Public Event Message(ByVal What As String)

    ''' <summary>
    ''' Declared WithEvents so Delete_Row can handle the menu's Delete_Row event; the constructor
    ''' also makes it the grid's ContextMenu.
    ''' </summary>
    Private WithEvents mobjContextMenu As DataZGrid_ContextMenu

    ''' <summary>
    ''' Selection back color saved on right mouse down and put back on right mouse up.
    ''' </summary>
    Private mlstruBackColor As System.Drawing.Color

    ''' <summary>
    ''' True only while DataGrid_CurrentCellChanged copies a cell value into an editor.
    ''' </summary>
    Private mblnPlacingControl As Boolean

    Public Sub New()
        MyBase.New()

        mobjContextMenu = New DataZGrid_ContextMenu
        InitializeComponent()

        Me.ContextMenu = mobjContextMenu
        Me.AlternatingBackColor = System.Drawing.Color.AliceBlue
        Me.AllowDrop = False
        Me.AllowNavigation = True
        Me.AllowSorting = True
        Me.RowHeadersVisible = True
        Me.ColumnHeadersVisible = True
    End Sub

    ''' <summary>
    ''' The column number follows a colon in the name. For example, column 3 gives
    ''' DataZGridCellControl:3, or DataZGridCellControl_Trim:3 when TrimHeight is True, which makes
    ''' the shown editor 10 pixels shorter than the cell.
    ''' </summary>
    Public Sub AddCellControl(ByVal aControl As System.Windows.Forms.Control, ByVal ShowInColumn As Short, Optional ByVal TrimHeight As Boolean = False)
        Try

            SuspendLayout()
            aControl.Visible = False
            If TrimHeight = True Then
                aControl.Name = "DataZGridCellControl_Trim:" & ShowInColumn.ToString

            Else
                aControl.Name = "DataZGridCellControl:" & ShowInColumn.ToString

            End If

            ' Edits reach the grid through this handler. Any earlier control with the same name is
            ' detached, removed and disposed first, so each name keeps one editor.
            AddHandler aControl.TextChanged, AddressOf Me.Control_TextChanged

            RemoveDupeControl(aControl.Name)
            Me.Controls.Add(aControl)
            ResumeLayout()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The name always carries the Trim marker. Nothing entries are skipped, and the other items
    ''' are appended after any the combo box already holds.
    ''' </summary>
    Public Sub AddCellControl(ByVal aControl As System.Windows.Forms.ComboBox, ByVal ComboBoxItems() As String, ByVal ShowInColumn As Short)
        Try
            SuspendLayout()
            aControl.Visible = False
            aControl.Name = "DataZGridCellControl_Trim:" & ShowInColumn.ToString
            RemoveDupeControl(aControl.Name)
            For Each strItem As String In ComboBoxItems
                If Not strItem Is Nothing Then
                    aControl.Items.Add(strItem)
                End If
            Next
            AddHandler aControl.TextChanged, AddressOf Me.Control_TextChanged
            Me.Controls.Add(aControl)
            ResumeLayout()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the ComboBox overload, but it builds its own AutoTextComboBox after clearing any
    ''' control already registered under the name.
    ''' </summary>
    Public Sub AddCellComboBox(ByVal ComboBoxItems() As String, ByVal ShowInColumn As Short)
        Try
            SuspendLayout()
            Dim strName As String = "DataZGridCellControl_Trim:" & ShowInColumn.ToString
            RemoveDupeControl(strName)
            Dim aControl As New AutoTextComboBox
            aControl.Visible = False
            aControl.Name = strName
            For Each strItem As String In ComboBoxItems
                If Not strItem Is Nothing Then
                    aControl.Items.Add(strItem)
                End If
            Next
            AddHandler aControl.TextChanged, AddressOf Me.Control_TextChanged
            Me.Controls.Add(aControl)
            ResumeLayout()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub RemoveDupeControl(ByVal Name As String)
        Try
            For Each OldControl As Control In Me.Controls
                If OldControl IsNot Nothing AndAlso OldControl.Name IsNot Nothing Then
                    If OldControl.Name = Name Then
                        RemoveHandler OldControl.TextChanged, AddressOf Me.Control_TextChanged
                        Me.Controls.Remove(OldControl)
                        OldControl.Dispose()
                    End If
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Named without the Trim marker, so the box takes the full cell height.
    ''' </summary>
    Public Sub AddCellOpenFileTextbox(ByVal OpenFileDialogTitle As String, ByVal FileFilter As String, ByVal ShowInColumn As Short)
        Try
            SuspendLayout()
            Dim aControl As New OpenFileTextbox
            aControl.Visible = False
            aControl.Title = OpenFileDialogTitle
            aControl.FileFilter = FileFilter
            aControl.Name = "DataZGridCellControl:" & ShowInColumn.ToString
            AddHandler aControl.TextChanged, AddressOf Me.Control_TextChanged
            Me.Controls.Add(aControl)
            ResumeLayout()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This also fires when an editor is placed on a newly entered cell. Nothing is written back
    ''' to the cell in that case.
    ''' </summary>
    Private Sub Control_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If mblnPlacingControl Then Exit Sub
            ' The editor's text is written as a string into whichever cell is current; a value the
            ' bound column cannot take raises an error that goes to RaiseException.
            Me.Item(CurrentCell) = CType(sender, Control).Text
            RaiseEvent AddedControlTextChanged()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every editor is visited on each cell change. The one whose column matches is placed over the
    ''' current cell, and the others are hidden and shrunk to zero width.
    ''' </summary>
    Private Sub DataGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentCellChanged
        Try
            Dim objValue As Object

            For Each usercontrol As Control In Me.Controls
                If InStr(usercontrol.Name, "DataZGridCellControl") > 0 Then
                    ' The column number is the text after the colon, e.g.
                    ' DataZGridCellControl_Trim:2 gives 2.
                    If Me.CurrentCell.ColumnNumber = CType(usercontrol.Name.Split(":")(1), Integer) Then
                        Me.SuspendLayout()

                        If InStr(usercontrol.Name, "Trim") > 0 Then
                            ' Trim editors are 10 pixels shorter, e.g. a 22 pixel cell gives a 12
                            ' pixel editor.
                            usercontrol.Height = Me.GetCurrentCellBounds.Height - 10
                        Else
                            usercontrol.Height = Me.GetCurrentCellBounds.Height
                        End If

                        usercontrol.Width = Me.GetCurrentCellBounds.Width
                        usercontrol.Left = Me.GetCurrentCellBounds.Left
                        usercontrol.Top = Me.GetCurrentCellBounds.Top
                        objValue = Me.Item(Me.CurrentCell)
                        ' The Finally resets the flag even if setting Text throws; otherwise later
                        ' edits would never reach the cell.
                        mblnPlacingControl = True
                        Try
                            If Not objValue Is Nothing Then
                                usercontrol.Text = objValue.ToString
                            Else
                                usercontrol.Text = ""
                            End If
                        Finally
                            mblnPlacingControl = False
                        End Try
                        ' BringToFront keeps the editor drawn above the grid, and Focus sends
                        ' typing straight into it.
                        usercontrol.Visible = True
                        usercontrol.BringToFront()
                        usercontrol.Focus()
                        Me.ResumeLayout()
                    Else
                        usercontrol.Visible = False
                        usercontrol.Width = 0
                    End If
                End If
            Next

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a scroll an editor no longer sits over its cell, so every editor is hidden; the next
    ''' cell change shows the right one again.
    ''' </summary>
    Private Sub DataGrid_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Scroll
        Try
            For Each usercontrol As Control In Me.Controls
                If InStr(usercontrol.Name, "DataZGridCellControl") > 0 Then
                    usercontrol.Visible = False
                    usercontrol.Width = 0
                End If
            Next

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub DataGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Try
            For Each usercontrol As Control In Me.Controls
                If InStr(usercontrol.Name, "DataZGridCellControl") > 0 Then
                    usercontrol.Visible = False
                    usercontrol.Width = 0
                End If
            Next

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' If DataSource is not a DataTable, the cast fails, the error goes to RaiseException and Get
    ''' returns Nothing.
    ''' </summary>
    Public Property [DataTable]() As DataTable
        Get
            Try

                Return CType(Me.DataSource, DataTable)

            Catch ex As Exception

                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As DataTable)
            Try

                Me.DataSource = Value

            Catch ex As Exception

                RaiseException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads the list to its end through EOC and NextItem, then binds a new table named DataTable1,
    ''' which replaces any earlier data source and its rows.
    ''' </summary>
    Public Sub AddColumns(ByVal ColumnNames As DataGridColumns)
        Try

            Dim DataTable1 As New DataTable("DataTable1")
            Dim DataColumn As DataColumn

            While Not ColumnNames.EOC
                Dim ColumngObj As DataGridColumn

                ' Ob holds the DataGridColumn stored by DataGridColumns.Add; its type and default
                ' value carry over to the new DataColumn.
                ColumngObj = CType(ColumnNames.NextItem.Ob, ValreRa.NetzFrame.Desk.Controls1.DataGridColumn)
                DataColumn = New DataColumn(ColumngObj.Name)
                DataColumn.DataType = ColumngObj.Type
                DataColumn.DefaultValue = ColumngObj.DefaultValue
                DataTable1.Columns.Add(DataColumn)

            End While

            DataTable = DataTable1

        Catch ex As Exception

            RaiseException(ex)
        End Try
    End Sub

    Private Sub Delete_Row() Handles mobjContextMenu.Delete_Row
        Try
            Dim i As Integer = Me.CurrentRowIndex
            If i > -1 Then
                ' Deleting through DefaultView keeps the index in step with the row order the grid
                ' shows. CurrentRowIndex of -1 means there is no row.
                Me.DataTable.DefaultView(i).Delete()
            Else
                RaiseMessage("No row to delete.")
            End If

        Catch ex As Exception

            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While the right button is down, the current row is selected in red; MouseUp restores the
    ''' saved color.
    ''' </summary>
    Private Sub DataZGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                If Not Me.DataSource Is Nothing Then
                    mlstruBackColor = Me.SelectionBackColor
                    Dim vlstruBackcolor As Color = Color.Red
                    Me.SelectionBackColor = vlstruBackcolor
                    Me.Select(Me.CurrentRowIndex)
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub DataZGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                If Not Me.DataSource Is Nothing Then
                    Me.SelectionBackColor = mlstruBackColor
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Errors go to the framework handler. If that handler throws, only its message is written to
    ''' the Windows event log with this class name as source, and nothing reaches the caller.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal ex As Exception)
        Try

            ValreRa.NetzFrame.Syztem.Xception.Handler(ex)
        Catch ex1 As Exception
            EventLog.WriteEntry("ValreRa.NetzFrame.Desk.Controls1.DataZGrid", ex1.Message, EventLogEntryType.Error)
        End Try
    End Sub


    Private Sub RaiseMessage(ByVal What As String)

        RaiseEvent Message(What)
    End Sub


End Class
