Partial Class CountriesComboBox

#Region " Component Designer generated code "

  Private Components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Caption = "Country"
    Name = "CountriesComboBox"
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
