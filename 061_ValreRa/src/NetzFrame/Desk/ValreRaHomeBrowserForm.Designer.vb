Namespace ValreRa.NetzFrame.Desk
    Partial Class ValreRaHomeBrowserForm
        Inherits FormZ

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

        Friend WithEvents WebBrowser1 As ValreRa.NetzFrame.Desk.Controls2.WebBrowser

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ValreRaHomeBrowserForm))
            Me.WebBrowser1 = New ValreRa.NetzFrame.Desk.Controls2.WebBrowser
            Me.SuspendLayout()
            '
            'WebBrowser1
            '
            Me.WebBrowser1.Anchor = CType(DirectCast(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Right) _
                        Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles), System.Windows.Forms.AnchorStyles)
            Me.WebBrowser1.DisplayTransition = ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.None
            Me.WebBrowser1.DocumentBodyHTML = Nothing
            Me.WebBrowser1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.WebBrowser1.LocalBackupURL = Nothing
            Me.WebBrowser1.Location = New System.Drawing.Point(3, 3)
            Me.WebBrowser1.Name = "WebBrowser1"
            Me.WebBrowser1.Size = New System.Drawing.Size(686, 533)
            Me.WebBrowser1.TabIndex = 0
            Me.WebBrowser1.TabStop = False
            Me.WebBrowser1.Tag = "Good Luck"
            '
            'ValreRaHomeBrowserForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(694, 540)
            Me.Controls.Add(Me.WebBrowser1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "ValreRaHomeBrowserForm"
            Me.Text = "ValreRa Co. - Home Page"
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
