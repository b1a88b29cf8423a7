Partial Class EditRichTextBox
    Inherits System.Windows.Forms.RichTextBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents EditContextMenu1 As EditContextMenu
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()

        Me.EditContextMenu1 = New EditContextMenu
        AddHandler Me.EditContextMenu1.Copy_Click, AddressOf Copy_Click_
        AddHandler Me.EditContextMenu1.Cut_Click, AddressOf Cut_Click_
        AddHandler Me.EditContextMenu1.Paste_Click, AddressOf Paste_Click_
        AddHandler Me.EditContextMenu1.Delete_Click, AddressOf Del_Click_
        AddHandler Me.EditContextMenu1.SelectAll_Click, AddressOf SelectAll_Click_
        AddHandler Me.EditContextMenu1.Undo_Click, AddressOf Undo_Click_
        Me.ContextMenu = Me.EditContextMenu1
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResumeLayout(False)

    End Sub

End Class
