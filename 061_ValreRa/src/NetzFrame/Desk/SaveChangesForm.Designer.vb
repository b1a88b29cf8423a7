Namespace ValreRa.NetzFrame.Desk

Partial Class SaveChangesForm
    Inherits ValreRa.NetzFrame.Desk.MDIChild

    Friend WithEvents YncButtons1 As ValreRa.NetzFrame.Desk.Controls1.YNCButtons
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SaveChangesForm))
        Me.YncButtons1 = New ValreRa.NetzFrame.Desk.Controls1.YNCButtons
        Me.SuspendLayout()
        '
        'YncButtons1
        '
        Me.YncButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YncButtons1.Location = New System.Drawing.Point(7, 9)
        Me.YncButtons1.Name = "YncButtons1"
        Me.YncButtons1.Size = New System.Drawing.Size(220, 48)
        Me.YncButtons1.TabIndex = 0
        '
        'SaveChangesForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Highlight
        Me.ClientSize = New System.Drawing.Size(238, 68)
        Me.ControlBox = False
        Me.Controls.Add(Me.YncButtons1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(248, 104)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(248, 104)
        Me.Name = "SaveChangesForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save Changes ?"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class

End Namespace
