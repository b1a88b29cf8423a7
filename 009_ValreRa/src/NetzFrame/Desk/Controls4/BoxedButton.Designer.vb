Namespace NetzFrame.Desk.Controls4
	Partial Class BoxedButton

#Region " Windows Form Designer generated code "

		'UserControl overrides dispose to clean up the component list.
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
		Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
		Friend WithEvents Button1 As System.Windows.Forms.Button
		Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container
			Me.GroupBox1 = New System.Windows.Forms.GroupBox
			Me.Button1 = New System.Windows.Forms.Button
			Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
			Me.GroupBox1.SuspendLayout()
			Me.SuspendLayout()
			'
			'GroupBox1
			'
			Me.GroupBox1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
			Me.GroupBox1.Controls.Add(Me.Button1)
			Me.GroupBox1.Location = New System.Drawing.Point(2, 0)
			Me.GroupBox1.Name = "GroupBox1"
			Me.GroupBox1.Size = New System.Drawing.Size(88, 48)
			Me.GroupBox1.TabIndex = 0
			Me.GroupBox1.TabStop = False
			'
			'Button1
			'
			Me.Button1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
			Me.Button1.Location = New System.Drawing.Point(8, 18)
			Me.Button1.Name = "Button1"
			Me.Button1.Size = New System.Drawing.Size(67, 23)
			Me.Button1.TabIndex = 0
			Me.Button1.Text = "Button1"
			'
			'BoxedButton
			'
			Me.Controls.Add(Me.GroupBox1)
			Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Name = "BoxedButton"
			Me.Size = New System.Drawing.Size(96, 48)
			Me.GroupBox1.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub

#End Region

	End Class

End Namespace
