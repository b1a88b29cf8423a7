Partial Class WebEditControl
    Inherits ValreRa.NetzFrame.Desk.Controls0.UserControlZ

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents EditRichTextBox1 As ValreRa.NetzFrame.Desk.Controls1.EditRichTextBox
    Friend WithEvents WebBrowser1 As ValreRa.NetzFrame.Desk.Controls2.WebBrowser

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EditRichTextBox1 = New ValreRa.NetzFrame.Desk.Controls1.EditRichTextBox
        Me.WebBrowser1 = New ValreRa.NetzFrame.Desk.Controls2.WebBrowser(Me.CallerAssemblyLocation)
        Me.SuspendLayout()
        '
        'EditRichTextBox1
        '
        Me.EditRichTextBox1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.EditRichTextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditRichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.EditRichTextBox1.Name = "EditRichTextBox1"
        Me.EditRichTextBox1.Size = New System.Drawing.Size(412, 210)
        Me.EditRichTextBox1.TabIndex = 0
        Me.EditRichTextBox1.Text = ""
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.WebBrowser1.DisplayTransition = ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.NoTransition
        Me.WebBrowser1.DocumentBodyHTML = Nothing
        Me.WebBrowser1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebBrowser1.LocalBackupURL = Nothing
        Me.WebBrowser1.Location = New System.Drawing.Point(2, 2)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(406, 206)
        Me.WebBrowser1.TabIndex = 1
        '
        'WebEditControl
        '
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.EditRichTextBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WebEditControl"
        Me.Size = New System.Drawing.Size(416, 216)
        Me.ResumeLayout(False)

    End Sub

End Class
