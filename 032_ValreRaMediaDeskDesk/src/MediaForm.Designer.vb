Partial Class MediaForm

#Region " Windows Form Designer generated code "

  Private components As System.ComponentModel.IContainer

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If components IsNot Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents MediaBrowserWithControls1 As ValreRa.NetzFrame.Desk.Controls2.MediaBrowserWithControls

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MediaForm))
    Me.MediaBrowserWithControls1 = New ValreRa.NetzFrame.Desk.Controls2.MediaBrowserWithControls(Me.CallerAssemblyLocation)
    Me.SuspendLayout()
    '
    'MediaBrowserWithControls1
    '
    Me.MediaBrowserWithControls1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.MediaBrowserWithControls1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MediaBrowserWithControls1.Location = New System.Drawing.Point(0, 0)
    Me.MediaBrowserWithControls1.Name = "MediaBrowserWithControls1"
    Me.MediaBrowserWithControls1.Size = New System.Drawing.Size(736, 551)
    Me.MediaBrowserWithControls1.TabIndex = 1
    '
    'MediaForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
    Me.ClientSize = New System.Drawing.Size(736, 566)
    Me.Controls.Add(Me.MediaBrowserWithControls1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "MediaForm"
    Me.Text = "Play"
    Me.Controls.SetChildIndex(Me.MediaBrowserWithControls1, 0)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
