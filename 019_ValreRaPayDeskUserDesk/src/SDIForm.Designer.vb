Partial Class SDIForm

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Friend WithEvents CreditCardPaymentControl1 As ValreRa.PayDesk.User.Desk.Controls.CreditCardPaymentControl
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SDIForm))
    Me.CreditCardPaymentControl1 = New ValreRa.PayDesk.User.Desk.Controls.CreditCardPaymentControl
    Me.SuspendLayout()
    '
    'CreditCardPaymentControl1
    '
    Me.CreditCardPaymentControl1.Caption = ""
    Me.CreditCardPaymentControl1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CreditCardPaymentControl1.Location = New System.Drawing.Point(6, 2)
    Me.CreditCardPaymentControl1.Name = "CreditCardPaymentControl1"
    Me.CreditCardPaymentControl1.Size = New System.Drawing.Size(416, 696)
    Me.CreditCardPaymentControl1.TabIndex = 1
    '
    'SDIForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
    Me.ClientSize = New System.Drawing.Size(432, 734)
    Me.Controls.Add(Me.CreditCardPaymentControl1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "SDIForm"
    Me.Tag = "PAY"
    Me.Text = "PayDesk"
    Me.Controls.SetChildIndex(Me.CreditCardPaymentControl1, 0)
    Me.ResumeLayout(False)

  End Sub

End Class
