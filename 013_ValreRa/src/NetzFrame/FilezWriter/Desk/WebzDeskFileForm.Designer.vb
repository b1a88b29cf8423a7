Imports ValreRa.NetzFrame.Desk.Controls4
Imports ValreRa.NetzFrame.Desk.Controls1

Namespace NetzFrame.FilezWriter.Desk

    Partial Public Class WebzDeskFileForm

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
        Friend WithEvents BoxedButton1 As BoxedButton
        Friend WithEvents OcaButtons1 As OCAButtons
        Friend WithEvents BoxedTextBox1 As BoxedTextBox
        Friend WithEvents BoxedTextBox2 As BoxedTextBox
        Friend WithEvents RequiredOptionalKey1 As RequiredOptionalKey
        Friend WithEvents BoxedComboBox1 As BoxedComboBox
        Friend WithEvents BoxedTextBox3 As BoxedTextBox
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.BoxedButton1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedButton
            Me.OcaButtons1 = New ValreRa.NetzFrame.Desk.Controls1.OCAButtons
            Me.BoxedTextBox1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
            Me.BoxedTextBox2 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
            Me.BoxedTextBox3 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox
            Me.BoxedComboBox1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedComboBox
            Me.RequiredOptionalKey1 = New ValreRa.NetzFrame.Desk.Controls4.RequiredOptionalKey
            Me.SuspendLayout()
            '
            'BoxedButton1
            '
            Me.BoxedButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BoxedButton1.ButtonText = "&Test"
            Me.BoxedButton1.Caption = ""
            Me.BoxedButton1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedButton1.Location = New System.Drawing.Point(166, 273)
            Me.BoxedButton1.Name = "BoxedButton1"
            Me.BoxedButton1.Size = New System.Drawing.Size(216, 48)
            Me.BoxedButton1.TabIndex = 4
            Me.BoxedButton1.ToolTipText = Nothing
            '
            'OcaButtons1
            '
            Me.OcaButtons1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.OcaButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.OcaButtons1.GroupBoxText = ""
            Me.OcaButtons1.Location = New System.Drawing.Point(166, 329)
            Me.OcaButtons1.Name = "OcaButtons1"
            Me.OcaButtons1.Size = New System.Drawing.Size(216, 40)
            Me.OcaButtons1.TabIndex = 5
            '
            'BoxedTextBox1
            '
            Me.BoxedTextBox1.Caption = "Type +"
            Me.BoxedTextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedTextBox1.IsOptional = False
            Me.BoxedTextBox1.IsRequired = True
            Me.BoxedTextBox1.Location = New System.Drawing.Point(47, 16)
            Me.BoxedTextBox1.Name = "BoxedTextBox1"
            Me.BoxedTextBox1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
            Me.BoxedTextBox1.Size = New System.Drawing.Size(296, 48)
            Me.BoxedTextBox1.TabIndex = 0
            Me.BoxedTextBox1.Tag = "Validating"
            Me.BoxedTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            '
            'BoxedTextBox2
            '
            Me.BoxedTextBox2.Caption = "Domain Host +"
            Me.BoxedTextBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedTextBox2.IsOptional = False
            Me.BoxedTextBox2.IsRequired = True
            Me.BoxedTextBox2.Location = New System.Drawing.Point(47, 72)
            Me.BoxedTextBox2.Name = "BoxedTextBox2"
            Me.BoxedTextBox2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
            Me.BoxedTextBox2.Size = New System.Drawing.Size(296, 48)
            Me.BoxedTextBox2.TabIndex = 1
            Me.BoxedTextBox2.Tag = "Validating"
            Me.BoxedTextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            '
            'BoxedTextBox3
            '
            Me.BoxedTextBox3.Caption = "Assembly Name +"
            Me.BoxedTextBox3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedTextBox3.IsOptional = False
            Me.BoxedTextBox3.IsRequired = True
            Me.BoxedTextBox3.Location = New System.Drawing.Point(47, 128)
            Me.BoxedTextBox3.Name = "BoxedTextBox3"
            Me.BoxedTextBox3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
            Me.BoxedTextBox3.Size = New System.Drawing.Size(296, 48)
            Me.BoxedTextBox3.TabIndex = 2
            Me.BoxedTextBox3.Tag = "Validating"
            Me.BoxedTextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            '
            'BoxedComboBox1
            '
            Me.BoxedComboBox1.Caption = "Interface +"
            Me.BoxedComboBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedComboBox1.IsOptional = False
            Me.BoxedComboBox1.IsRequired = True
            Me.BoxedComboBox1.Location = New System.Drawing.Point(47, 184)
            Me.BoxedComboBox1.Name = "BoxedComboBox1"
            Me.BoxedComboBox1.Size = New System.Drawing.Size(136, 48)
            Me.BoxedComboBox1.TabIndex = 3
            Me.BoxedComboBox1.Tag = "Validating"
            '
            'RequiredOptionalKey1
            '
            Me.RequiredOptionalKey1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.RequiredOptionalKey1.Location = New System.Drawing.Point(47, 265)
            Me.RequiredOptionalKey1.Name = "RequiredOptionalKey1"
            Me.RequiredOptionalKey1.Size = New System.Drawing.Size(96, 56)
            Me.RequiredOptionalKey1.TabIndex = 6
            '
            'WebzDeskFileForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
            Me.ClientSize = New System.Drawing.Size(392, 406)
            Me.Controls.Add(Me.RequiredOptionalKey1)
            Me.Controls.Add(Me.BoxedComboBox1)
            Me.Controls.Add(Me.BoxedTextBox3)
            Me.Controls.Add(Me.BoxedTextBox2)
            Me.Controls.Add(Me.BoxedTextBox1)
            Me.Controls.Add(Me.BoxedButton1)
            Me.Controls.Add(Me.OcaButtons1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
            Me.HelpID = 1
            Me.MaximizeBox = False
            Me.Name = "WebzDeskFileForm"
            Me.Tag = "WRF"
            Me.Text = "WebzDesk Resource File"
            Me.Controls.SetChildIndex(Me.OcaButtons1, 0)
            Me.Controls.SetChildIndex(Me.BoxedButton1, 0)
            Me.Controls.SetChildIndex(Me.BoxedTextBox1, 0)
            Me.Controls.SetChildIndex(Me.BoxedTextBox2, 0)
            Me.Controls.SetChildIndex(Me.BoxedTextBox3, 0)
            Me.Controls.SetChildIndex(Me.BoxedComboBox1, 0)
            Me.Controls.SetChildIndex(Me.RequiredOptionalKey1, 0)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
