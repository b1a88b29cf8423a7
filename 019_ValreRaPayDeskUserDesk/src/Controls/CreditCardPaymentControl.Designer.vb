Namespace Controls
    Partial Class CreditCardPaymentControl
        Inherits ValreRa.NetzFrame.Desk.Controls0.ValidatingControlsManager

        Friend WithEvents ProductTypeComboBox1 As ValreRa.NetzFrame.Desk.Controls4.ProductTypeComboBox
        Friend WithEvents QuantityBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents PromoCodeBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents EmailBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents FirstNameBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents LastNameBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents CompanyBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents AddressBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents CityBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents StatesComboBox1 As ValreRa.NetzFrame.Desk.Controls5.StatesComboBox
        Friend WithEvents CountriesComboBox1 As ValreRa.NetzFrame.Desk.Controls5.CountriesComboBox
        Friend WithEvents ZipBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents ZipPlus4Box As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents CreditCardTypeCombobox1 As ValreRa.NetzFrame.Desk.Controls4.CreditCardTypeCombobox
        Friend WithEvents CardNumberBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents VerifyCodeBox As ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
        Friend WithEvents CreditCardExpirationDateComboBox1 As ValreRa.NetzFrame.Desk.Controls4.CreditCardExpirationDateComboBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents PriceLabel1 As ValreRa.NetzFrame.Desk.Controls4.PriceLabel
        Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
        Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.ProductTypeComboBox1 = New ValreRa.NetzFrame.Desk.Controls4.ProductTypeComboBox
            Me.QuantityBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.PromoCodeBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.EmailBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.FirstNameBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.LastNameBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.CompanyBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.AddressBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.CityBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.StatesComboBox1 = New ValreRa.NetzFrame.Desk.Controls5.StatesComboBox
            Me.CountriesComboBox1 = New ValreRa.NetzFrame.Desk.Controls5.CountriesComboBox
            Me.ZipBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.ZipPlus4Box = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.CreditCardTypeCombobox1 = New ValreRa.NetzFrame.Desk.Controls4.CreditCardTypeCombobox
            Me.CardNumberBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.VerifyCodeBox = New ValreRa.NetzFrame.Desk.Controls4.ValidatingColorCaptionBoxedTextbox
            Me.CreditCardExpirationDateComboBox1 = New ValreRa.NetzFrame.Desk.Controls4.CreditCardExpirationDateComboBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.PriceLabel1 = New ValreRa.NetzFrame.Desk.Controls4.PriceLabel
            Me.CheckBox1 = New System.Windows.Forms.CheckBox
            Me.Button1 = New System.Windows.Forms.Button
            Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
            Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
            Me.SuspendLayout()
            '
            'ProductTypeComboBox1
            '
            Me.ProductTypeComboBox1.IsOptional = False
            Me.ProductTypeComboBox1.IsRequired = True
            Me.ProductTypeComboBox1.Location = New System.Drawing.Point(0, 42)
            Me.ProductTypeComboBox1.Name = "ProductTypeComboBox1"
            Me.ProductTypeComboBox1.Size = New System.Drawing.Size(136, 48)
            Me.ProductTypeComboBox1.TabIndex = 0
            Me.ProductTypeComboBox1.Tag = "Validating"
            '
            'QuantityBox
            '
            Me.QuantityBox.Caption = "Quantity"
            Me.QuantityBox.IsOptional = False
            Me.QuantityBox.IsRequired = True
            Me.QuantityBox.Location = New System.Drawing.Point(138, 42)
            Me.QuantityBox.Name = "QuantityBox"
            Me.QuantityBox.Size = New System.Drawing.Size(136, 48)
            Me.QuantityBox.TabIndex = 1
            Me.QuantityBox.Tag = "Validating"
            '
            'PromoCodeBox
            '
            Me.PromoCodeBox.Caption = "Promo Code"
            Me.PromoCodeBox.IsOptional = True
            Me.PromoCodeBox.IsRequired = False
            Me.PromoCodeBox.Location = New System.Drawing.Point(276, 42)
            Me.PromoCodeBox.Name = "PromoCodeBox"
            Me.PromoCodeBox.Size = New System.Drawing.Size(136, 48)
            Me.PromoCodeBox.TabIndex = 2
            Me.PromoCodeBox.Tag = "Validating"
            '
            'EmailBox
            '
            Me.EmailBox.Caption = "Email Address"
            Me.EmailBox.IsOptional = False
            Me.EmailBox.IsRequired = True
            Me.EmailBox.Location = New System.Drawing.Point(138, 92)
            Me.EmailBox.Name = "EmailBox"
            Me.EmailBox.Size = New System.Drawing.Size(274, 48)
            Me.EmailBox.TabIndex = 3
            Me.EmailBox.Tag = "Validating"
            '
            'FirstNameBox
            '
            Me.FirstNameBox.Caption = "First Name"
            Me.FirstNameBox.IsOptional = False
            Me.FirstNameBox.IsRequired = True
            Me.FirstNameBox.Location = New System.Drawing.Point(0, 142)
            Me.FirstNameBox.Name = "FirstNameBox"
            Me.FirstNameBox.Size = New System.Drawing.Size(136, 48)
            Me.FirstNameBox.TabIndex = 4
            Me.FirstNameBox.Tag = "Validating"
            '
            'LastNameBox
            '
            Me.LastNameBox.Caption = "Last Name"
            Me.LastNameBox.IsOptional = False
            Me.LastNameBox.IsRequired = True
            Me.LastNameBox.Location = New System.Drawing.Point(138, 142)
            Me.LastNameBox.Name = "LastNameBox"
            Me.LastNameBox.Size = New System.Drawing.Size(136, 48)
            Me.LastNameBox.TabIndex = 5
            Me.LastNameBox.Tag = "Validating"
            '
            'CompanyBox
            '
            Me.CompanyBox.Caption = "Company"
            Me.CompanyBox.IsOptional = True
            Me.CompanyBox.IsRequired = False
            Me.CompanyBox.Location = New System.Drawing.Point(276, 142)
            Me.CompanyBox.Name = "CompanyBox"
            Me.CompanyBox.Size = New System.Drawing.Size(136, 48)
            Me.CompanyBox.TabIndex = 6
            Me.CompanyBox.Tag = "Validating"
            '
            'AddressBox
            '
            Me.AddressBox.Caption = "Billing Address"
            Me.AddressBox.IsOptional = False
            Me.AddressBox.IsRequired = True
            Me.AddressBox.Location = New System.Drawing.Point(138, 192)
            Me.AddressBox.Name = "AddressBox"
            Me.AddressBox.Size = New System.Drawing.Size(274, 48)
            Me.AddressBox.TabIndex = 7
            Me.AddressBox.Tag = "Validating"
            '
            'CityBox
            '
            Me.CityBox.Caption = "City"
            Me.CityBox.IsOptional = False
            Me.CityBox.IsRequired = True
            Me.CityBox.Location = New System.Drawing.Point(0, 242)
            Me.CityBox.Name = "CityBox"
            Me.CityBox.Size = New System.Drawing.Size(136, 48)
            Me.CityBox.TabIndex = 8
            Me.CityBox.Tag = "Validating"
            '
            'StatesComboBox1
            '
            Me.StatesComboBox1.IsOptional = False
            Me.StatesComboBox1.IsRequired = True
            Me.StatesComboBox1.Location = New System.Drawing.Point(138, 242)
            Me.StatesComboBox1.Name = "StatesComboBox1"
            Me.StatesComboBox1.Size = New System.Drawing.Size(136, 48)
            Me.StatesComboBox1.TabIndex = 9
            Me.StatesComboBox1.Tag = "Validating"
            '
            'CountriesComboBox1
            '
            Me.CountriesComboBox1.IsOptional = False
            Me.CountriesComboBox1.IsRequired = True
            Me.CountriesComboBox1.Location = New System.Drawing.Point(276, 242)
            Me.CountriesComboBox1.Name = "CountriesComboBox1"
            Me.CountriesComboBox1.Size = New System.Drawing.Size(136, 48)
            Me.CountriesComboBox1.TabIndex = 10
            Me.CountriesComboBox1.Tag = "Validating"
            '
            'ZipBox
            '
            Me.ZipBox.Caption = "Zip Code"
            Me.ZipBox.IsOptional = False
            Me.ZipBox.IsRequired = True
            Me.ZipBox.Location = New System.Drawing.Point(0, 292)
            Me.ZipBox.Name = "ZipBox"
            Me.ZipBox.Size = New System.Drawing.Size(136, 48)
            Me.ZipBox.TabIndex = 11
            Me.ZipBox.Tag = "Validating"
            '
            'ZipPlus4Box
            '
            Me.ZipPlus4Box.Caption = "Zip + 4"
            Me.ZipPlus4Box.IsOptional = True
            Me.ZipPlus4Box.IsRequired = False
            Me.ZipPlus4Box.Location = New System.Drawing.Point(138, 292)
            Me.ZipPlus4Box.Name = "ZipPlus4Box"
            Me.ZipPlus4Box.Size = New System.Drawing.Size(136, 48)
            Me.ZipPlus4Box.TabIndex = 12
            Me.ZipPlus4Box.Tag = "Validating"
            '
            'CreditCardTypeCombobox1
            '
            Me.CreditCardTypeCombobox1.IsOptional = False
            Me.CreditCardTypeCombobox1.IsRequired = True
            Me.CreditCardTypeCombobox1.Location = New System.Drawing.Point(276, 292)
            Me.CreditCardTypeCombobox1.Name = "CreditCardTypeCombobox1"
            Me.CreditCardTypeCombobox1.Size = New System.Drawing.Size(136, 48)
            Me.CreditCardTypeCombobox1.TabIndex = 13
            Me.CreditCardTypeCombobox1.Tag = "Validating"
            '
            'CardNumberBox
            '
            Me.CardNumberBox.Caption = "Card Number"
            Me.CardNumberBox.IsOptional = False
            Me.CardNumberBox.IsRequired = True
            Me.CardNumberBox.Location = New System.Drawing.Point(0, 342)
            Me.CardNumberBox.Name = "CardNumberBox"
            Me.CardNumberBox.Size = New System.Drawing.Size(274, 48)
            Me.CardNumberBox.TabIndex = 14
            Me.CardNumberBox.Tag = "Validating"
            '
            'VerifyCodeBox
            '
            Me.VerifyCodeBox.Caption = "Verify Code"
            Me.VerifyCodeBox.IsOptional = False
            Me.VerifyCodeBox.IsRequired = True
            Me.VerifyCodeBox.Location = New System.Drawing.Point(276, 342)
            Me.VerifyCodeBox.Name = "VerifyCodeBox"
            Me.VerifyCodeBox.Size = New System.Drawing.Size(136, 48)
            Me.VerifyCodeBox.TabIndex = 15
            Me.VerifyCodeBox.Tag = "Validating"
            '
            'CreditCardExpirationDateComboBox1
            '
            Me.CreditCardExpirationDateComboBox1.IsOptional = False
            Me.CreditCardExpirationDateComboBox1.IsRequired = True
            Me.CreditCardExpirationDateComboBox1.Location = New System.Drawing.Point(0, 392)
            Me.CreditCardExpirationDateComboBox1.Name = "CreditCardExpirationDateComboBox1"
            Me.CreditCardExpirationDateComboBox1.Size = New System.Drawing.Size(152, 48)
            Me.CreditCardExpirationDateComboBox1.TabIndex = 16
            Me.CreditCardExpirationDateComboBox1.Tag = "Validating"
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(0, 0)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(416, 20)
            Me.Label1.TabIndex = 17
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(0, 20)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(416, 20)
            Me.Label2.TabIndex = 18
            '
            'PriceLabel1
            '
            Me.PriceLabel1.Location = New System.Drawing.Point(0, 96)
            Me.PriceLabel1.Name = "PriceLabel1"
            Me.PriceLabel1.Size = New System.Drawing.Size(136, 40)
            Me.PriceLabel1.TabIndex = 19
            '
            'CheckBox1
            '
            Me.CheckBox1.Location = New System.Drawing.Point(0, 200)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(136, 24)
            Me.CheckBox1.TabIndex = 20
            Me.CheckBox1.Text = "Bill to company"
            '
            'Button1
            '
            Me.Button1.Enabled = False
            Me.Button1.Location = New System.Drawing.Point(276, 410)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(136, 30)
            Me.Button1.TabIndex = 21
            Me.Button1.Text = "Buy &Now"
            '
            'LinkLabel1
            '
            Me.LinkLabel1.Location = New System.Drawing.Point(0, 470)
            Me.LinkLabel1.Name = "LinkLabel1"
            Me.LinkLabel1.Size = New System.Drawing.Size(200, 20)
            Me.LinkLabel1.TabIndex = 22
            Me.LinkLabel1.Text = "Privacy Policy"
            '
            'LinkLabel2
            '
            Me.LinkLabel2.Location = New System.Drawing.Point(212, 470)
            Me.LinkLabel2.Name = "LinkLabel2"
            Me.LinkLabel2.Size = New System.Drawing.Size(200, 20)
            Me.LinkLabel2.TabIndex = 23
            Me.LinkLabel2.Text = "Support"
            '
            'CreditCardPaymentControl
            '
            Me.Controls.Add(Me.ProductTypeComboBox1)
            Me.Controls.Add(Me.QuantityBox)
            Me.Controls.Add(Me.PromoCodeBox)
            Me.Controls.Add(Me.EmailBox)
            Me.Controls.Add(Me.FirstNameBox)
            Me.Controls.Add(Me.LastNameBox)
            Me.Controls.Add(Me.CompanyBox)
            Me.Controls.Add(Me.AddressBox)
            Me.Controls.Add(Me.CityBox)
            Me.Controls.Add(Me.StatesComboBox1)
            Me.Controls.Add(Me.CountriesComboBox1)
            Me.Controls.Add(Me.ZipBox)
            Me.Controls.Add(Me.ZipPlus4Box)
            Me.Controls.Add(Me.CreditCardTypeCombobox1)
            Me.Controls.Add(Me.CardNumberBox)
            Me.Controls.Add(Me.VerifyCodeBox)
            Me.Controls.Add(Me.CreditCardExpirationDateComboBox1)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.PriceLabel1)
            Me.Controls.Add(Me.CheckBox1)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.LinkLabel1)
            Me.Controls.Add(Me.LinkLabel2)
            Me.Name = "CreditCardPaymentControl"
            Me.Size = New System.Drawing.Size(416, 696)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
