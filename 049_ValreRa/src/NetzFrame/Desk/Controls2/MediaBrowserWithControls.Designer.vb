Namespace NetzFrame.Desk.Controls2

    Partial Public Class MediaBrowserWithControls

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents WebBrowser1 As WebBrowser
        Friend WithEvents MediaBrowserControls1 As MediaBrowserControls

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.WebBrowser1 = New WebBrowser(CallerAssemblyLocation)
            Me.MediaBrowserControls1 = New MediaBrowserControls(CallerAssemblyLocation)
            Me.SuspendLayout()
            '
            'WebBrowser1
            '
            Me.WebBrowser1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.WebBrowser1.DisplayTransition = WebBrowser.Transition.Null
            Me.WebBrowser1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.WebBrowser1.LocalBackupURL = Nothing
            Me.WebBrowser1.Location = New System.Drawing.Point(8, 48)
            Me.WebBrowser1.Name = "WebBrowser1"
            Me.WebBrowser1.Size = New System.Drawing.Size(392, 184)
            Me.WebBrowser1.TabIndex = 0
            '
            'MediaBrowserControls1
            '
            Me.MediaBrowserControls1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MediaBrowserControls1.Location = New System.Drawing.Point(8, 2)
            Me.MediaBrowserControls1.Name = "MediaBrowserControls1"
            Me.MediaBrowserControls1.Size = New System.Drawing.Size(384, 40)
            Me.MediaBrowserControls1.TabIndex = 1
            '
            'MediaBrowserWithControls
            '
            Me.Controls.Add(Me.MediaBrowserControls1)
            Me.Controls.Add(Me.WebBrowser1)
            Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "MediaBrowserWithControls"
            Me.Size = New System.Drawing.Size(400, 240)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
