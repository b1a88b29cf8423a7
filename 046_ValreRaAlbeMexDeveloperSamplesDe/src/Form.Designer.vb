Partial Class Form
    Inherits ValreRa.NetzFrame.Desk.SDIForm
    Friend WithEvents WebBrowserWithControls1 As ValreRa.NetzFrame.Desk.Controls2.WebBrowserWithControls

#Region                                 " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form))
        Me.WebBrowserWithControls1 = New ValreRa.NetzFrame.Desk.Controls2.WebBrowserWithControls(Me.CallerAssemblyLocation)
        Me.SuspendLayout()
        '
        'WebBrowserWithControls1
        '
        Me.WebBrowserWithControls1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.WebBrowserWithControls1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebBrowserWithControls1.Location = New System.Drawing.Point(-4, 0)
        Me.WebBrowserWithControls1.Name = "WebBrowserWithControls1"
        Me.WebBrowserWithControls1.Size = New System.Drawing.Size(736, 688)
        Me.WebBrowserWithControls1.TabIndex = 1
        '
        'Form
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(728, 710)
        Me.Controls.Add(Me.WebBrowserWithControls1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form"
        Me.Text = "AlbeMex Developer Samples"
        Me.Controls.SetChildIndex(Me.WebBrowserWithControls1, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
