Namespace NetzFrame.Desk.Controls4

    Partial Class MonthYearNowFutureComboBox
        Inherits ValreRa.NetzFrame.Desk.Controls0.ValidatingUserControlZ

        Friend WithEvents MonthComboBox1 As ValreRa.NetzFrame.Desk.Controls4.MonthComboBox
        Friend WithEvents YearNowFutureComboBox1 As ValreRa.NetzFrame.Desk.Controls4.YearNowFutureComboBox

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
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.YearNowFutureComboBox1 = New ValreRa.NetzFrame.Desk.Controls4.YearNowFutureComboBox
            Me.MonthComboBox1 = New ValreRa.NetzFrame.Desk.Controls4.MonthComboBox
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.YearNowFutureComboBox1)
            Me.GroupBox1.Controls.Add(Me.MonthComboBox1)
            Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(152, 72)
            Me.GroupBox1.TabIndex = 0
            Me.GroupBox1.TabStop = False
            '
            'YearNowFutureComboBox1
            '
            Me.YearNowFutureComboBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.YearNowFutureComboBox1.HowManyFutureYears = 5
            Me.YearNowFutureComboBox1.Location = New System.Drawing.Point(67, 15)
            Me.YearNowFutureComboBox1.Name = "YearNowFutureComboBox1"
            Me.YearNowFutureComboBox1.Size = New System.Drawing.Size(79, 48)
            Me.YearNowFutureComboBox1.TabIndex = 1
            '
            'MonthComboBox1
            '
            Me.MonthComboBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MonthComboBox1.Location = New System.Drawing.Point(6, 15)
            Me.MonthComboBox1.Name = "MonthComboBox1"
            Me.MonthComboBox1.Size = New System.Drawing.Size(62, 48)
            Me.MonthComboBox1.TabIndex = 0
            '
            'MonthYearNowFutureComboBox
            '
            Me.Controls.Add(Me.GroupBox1)
            Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "MonthYearNowFutureComboBox"
            Me.Size = New System.Drawing.Size(152, 72)
            Me.GroupBox1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    End Class

End Namespace
