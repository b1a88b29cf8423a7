' A country combo box: when Load fires, it fills its list from the embedded Countries.txt through
' the inherited LoadData, showing field 1 of each entry, and a double-click calls FindItem for
' "United States".
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer On

#End Region

#Region " Namespace "

#Region " Countries Combo Box "

<Serializable()> _
Public Class CountriesComboBox : Inherits CollectionComboBox

#Region " Custom Code "

#Region " Constructors "

  Public Sub New()

    MyBase.New()
    InitializeComponent()
    ' The list is filled when the control's Load event fires, not here in the constructor.
    AddHandler MyBase.Load, AddressOf Me_Load

  End Sub

#End Region

#Region " Properties "

#End Region

#Region " Methods "

#End Region

#End Region

#Region " Handlers "

#End Region

#Region " Event Handlers "

  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    LoadData("Countries.txt")
  End Sub

  Private mbooShownTip As Boolean
  Private Sub Me_DoubleClick() Handles Me.DoubleClick

    Try
      Me.FindItem("United States", True)
    Catch ex As Exception
      RaiseException(ex)
    End Try

  End Sub

#End Region

End Class

#End Region

#End Region
