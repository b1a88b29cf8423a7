Option Strict On
Option Explicit On 

Imports ValreRa.NetzFrame.Desk.Controls4
Imports ValreRa.NetzFrame.Desk.Controls1

Namespace LanraTra.FilezWriter.Desk
    Partial Class SecurityFileForm
        Inherits ValreRa.NetzFrame.Desk.OCADocStateMDIChild

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents OcaButtons1 As OCAButtons
        Friend WithEvents EditRichTextBox1 As EditRichTextBox
        Friend WithEvents BoxedButton1 As ValreRa.NetzFrame.Desk.Controls4.BoxedButton
        Friend WithEvents BoxedTextBox1 As ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.OcaButtons1 = New ValreRa.NetzFrame.Desk.Controls1.OCAButtons()
            Me.EditRichTextBox1 = New ValreRa.NetzFrame.Desk.Controls1.EditRichTextBox()
            Me.BoxedButton1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedButton()
            Me.BoxedTextBox1 = New ValreRa.NetzFrame.Desk.Controls4.BoxedTextBox()
            Me.SuspendLayout()
            '
            'OcaButtons1
            '
            Me.OcaButtons1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.OcaButtons1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.OcaButtons1.GroupBoxText = ""
            Me.OcaButtons1.Location = New System.Drawing.Point(328, 448)
            Me.OcaButtons1.Name = "OcaButtons1"
            Me.OcaButtons1.Size = New System.Drawing.Size(216, 40)
            Me.OcaButtons1.TabIndex = 3
            '
            'EditRichTextBox1
            '
            Me.EditRichTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.EditRichTextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.EditRichTextBox1.Location = New System.Drawing.Point(0, 0)
            Me.EditRichTextBox1.Name = "EditRichTextBox1"
            Me.EditRichTextBox1.Size = New System.Drawing.Size(552, 384)
            Me.EditRichTextBox1.TabIndex = 0
            Me.EditRichTextBox1.Text = ""
            '
            'BoxedButton1
            '
            Me.BoxedButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BoxedButton1.ButtonText = "&Test"
            Me.BoxedButton1.Caption = ""
            Me.BoxedButton1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedButton1.Location = New System.Drawing.Point(328, 393)
            Me.BoxedButton1.Name = "BoxedButton1"
            Me.BoxedButton1.Size = New System.Drawing.Size(216, 48)
            Me.BoxedButton1.TabIndex = 2
            Me.BoxedButton1.ToolTipText = Nothing
            '
            'BoxedTextBox1
            '
            Me.BoxedTextBox1.Caption = "Private Key {8 character minimum} (optional)"
            Me.BoxedTextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.BoxedTextBox1.IsOptional = False
            Me.BoxedTextBox1.IsRequired = False
            Me.BoxedTextBox1.Location = New System.Drawing.Point(8, 395)
            Me.BoxedTextBox1.Name = "BoxedTextBox1"
            Me.BoxedTextBox1.Size = New System.Drawing.Size(312, 48)
            Me.BoxedTextBox1.TabIndex = 1
            Me.BoxedTextBox1.Tag = "Validating"
            '
            'SecurityFileForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
            Me.ClientSize = New System.Drawing.Size(550, 516)
            Me.Controls.Add(Me.BoxedTextBox1)
            Me.Controls.Add(Me.BoxedButton1)
            Me.Controls.Add(Me.EditRichTextBox1)
            Me.Controls.Add(Me.OcaButtons1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
            Me.HelpID = 1
            Me.Name = "SecurityFileForm"
            Me.Tag = "SF"
            Me.Text = "Security File"
            Me.Controls.SetChildIndex(Me.OcaButtons1, 0)
            Me.Controls.SetChildIndex(Me.EditRichTextBox1, 0)
            Me.Controls.SetChildIndex(Me.BoxedButton1, 0)
            Me.Controls.SetChildIndex(Me.BoxedTextBox1, 0)
            Me.ResumeLayout(False)

        End Sub


    End Class
End Namespace
