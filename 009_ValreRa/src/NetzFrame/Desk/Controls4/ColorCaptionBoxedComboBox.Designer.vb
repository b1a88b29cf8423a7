Namespace NetzFrame.Desk.Controls4
    Partial Class ColorCaptionBoxedComboBox
        Inherits ValreRa.NetzFrame.Desk.Controls4.BoxedComboBox

#Region " Windows Form Designer generated code "

        'Required by the Component Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Component Designer
        'It can be modified using the Component Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            '
            'ColorCaptionBoxedComboBox
            '
            Name = "ColorCaptionBoxedComboBox"

        End Sub

#End Region

        'Component overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
