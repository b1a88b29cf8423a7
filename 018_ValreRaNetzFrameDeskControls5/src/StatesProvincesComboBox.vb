' A combo box for states and provinces: it keeps what StatesComboBox provides and, when Load
' fires, calls LoadData with the embedded Provinces.txt, showing field 1 of each entry.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer On

#End Region

#Region " Namespace "


#Region " States / Provinces Combo Box "

Public Class StatesProvincesComboBox : Inherits StatesComboBox

#Region " Custom Code "

#Region " Constructors "

  Public Sub New()

    MyBase.New()
    InitializeComponent()
    ' The handler is added in the constructor, so each instance loads the provinces file on its
    ' own Load.
    AddHandler MyBase.Load, AddressOf StatesProvincesComboBox_Load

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

  Private Sub StatesProvincesComboBox_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    LoadData("Provinces.txt")
  End Sub

#End Region

End Class

#End Region

#End Region
