Namespace ValreRa.NetzFrame.Desk

    Partial Public Class SDIForm
        Inherits FormZ

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
        Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel


        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.StatusBar1 = New System.Windows.Forms.StatusBar
            Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
            CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'StatusBar1
            '
            Me.StatusBar1.Location = New System.Drawing.Point(0, 352)
            Me.StatusBar1.Name = "StatusBar1"
            Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
            Me.StatusBar1.Size = New System.Drawing.Size(400, 22)
            Me.StatusBar1.SizingGrip = False
            Me.StatusBar1.TabIndex = 0
            Me.StatusBar1.ShowPanels = False
            Me.StatusBar1.Visible = False
            Me.StatusBar1.Enabled = False
            '
            'SDIForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(400, 374)
            Me.Controls.Add(Me.StatusBar1)
            Me.Name = "SDIForm"
            Me.Text = "SDIForm"
            CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
