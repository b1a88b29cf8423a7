Namespace NetzFrame.Desk.Controls2
Partial Public Class WebBrowserWithControls
    Inherits Controls0.UserControlZ
#Region " Windows Form Designer generated code "
    'WebBrowserWithControls overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents WebBrowserControls1 As WebBrowserControls
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WebBrowser1 = New ValreRa.NetzFrame.Desk.Controls2.WebBrowser(Me.CallerAssemblyLocation)
        Me.WebBrowserControls1 = New ValreRa.NetzFrame.Desk.Controls2.WebBrowserControls(Me.CallerAssemblyLocation)
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.DisplayTransition = ValreRa.NetzFrame.Desk.Controls2.WebBrowser.Transition.Null
        Me.WebBrowser1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebBrowser1.LocalBackupURL = Nothing
        Me.WebBrowser1.Location = New System.Drawing.Point(8, 48)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(664, 272)
        Me.WebBrowser1.TabIndex = 0
        '
        'WebBrowserControls1
        '
        Me.WebBrowserControls1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebBrowserControls1.Location = New System.Drawing.Point(8, 1)
        Me.WebBrowserControls1.Name = "WebBrowserControls1"
        Me.WebBrowserControls1.Size = New System.Drawing.Size(664, 40)
        Me.WebBrowserControls1.TabIndex = 1
        '
        'WebBrowserWithControls
        '
        Me.Controls.Add(Me.WebBrowserControls1)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WebBrowserWithControls"
        Me.Size = New System.Drawing.Size(680, 328)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
