#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer On

#End Region

#Region " Namespace "


#Region " States Combo Box "

''' <summary>
''' State lookup box with the "State" caption, and the base of StatesProvincesComboBox.
''' </summary>
Public Class StatesComboBox : Inherits CollectionComboBox

#Region " Custom Code "

#Region " Constructors "

  ''' <summary>
  ''' Runs the base and designer setup first, then subscribes to the control's own Load event, so
  ''' the list is filled when the control loads rather than during construction.
  ''' </summary>
  Public Sub New()

    MyBase.New()
    InitializeComponent()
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
    ' Passes the file name to the inherited LoadData, which does the actual filling.
    LoadData("States.txt")
  End Sub

#End Region

End Class

#End Region


#End Region
