Namespace NetzFrame.Desk.Controls2

Partial Public Class WebBrowser

#Region " Dispose "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Windows Form Designer generated code "

    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents WebBrowser_ContextMenu1 As WebBrowser_ContextMenu
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WebBrowser))
        Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser
        Me.WebBrowser_ContextMenu1 = New WebBrowser_ContextMenu
        CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxWebBrowser1
        '
        Me.AxWebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxWebBrowser1.Enabled = True
        Me.AxWebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.AxWebBrowser1.OcxState = CType(resources.GetObject("AxWebBrowser1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWebBrowser1.Size = New System.Drawing.Size(456, 280)
        Me.AxWebBrowser1.TabIndex = 0
        '
        'WebBrowser
        '
        Me.ContextMenu = Me.WebBrowser_ContextMenu1
        Me.Controls.Add(Me.AxWebBrowser1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WebBrowser"
        Me.Size = New System.Drawing.Size(456, 280)
        CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

End Namespace
