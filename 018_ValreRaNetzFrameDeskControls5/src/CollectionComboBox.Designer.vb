Partial Class CollectionComboBox

#Region " Component Designer generated code "

  Private Components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Components = New System.ComponentModel.Container()
  End Sub

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not Components Is Nothing Then
        Components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

#End Region

End Class
