Namespace ValreRa.NetzFrame.Desk
    Partial Class ErrorForm
        Inherits MDIChild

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

        Friend WithEvents WebEditControl1 As ValreRa.NetzFrame.Desk.Controls3.WebEditControl

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ErrorForm))
            Me.WebEditControl1 = New ValreRa.NetzFrame.Desk.Controls3.WebEditControl(CallerAssemblyLocation)
            Me.SuspendLayout()
            '
            'WebEditControl1
            '
            Me.WebEditControl1.Anchor = CType(DirectCast(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Right) _
                        Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles), System.Windows.Forms.AnchorStyles)
            Me.WebEditControl1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.WebEditControl1.Location = New System.Drawing.Point(2, 2)
            Me.WebEditControl1.Name = "WebEditControl1"
            Me.WebEditControl1.Size = New System.Drawing.Size(468, 191)
            Me.WebEditControl1.TabIndex = 1
            '
            'ErrorForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
            Me.ClientSize = New System.Drawing.Size(472, 190)
            Me.Controls.Add(Me.WebEditControl1)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "ErrorForm"
            Me.Text = "Error"
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
