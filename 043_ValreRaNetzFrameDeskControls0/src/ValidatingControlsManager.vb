' Counts how many required validating controls inside it have been validated, and raises
' RequiredValidationsComplete when all of them have. On the base Entered event it walks its direct
' children and, recursively, the children of GroupBoxes. For each child tagged "Validating" it
' counts the control if IsRequired is set and subscribes AddValidated to its RequiredValidatated
' event. Each such event adds one to a tally, and when the tally reaches the required count the
' completion event fires.
Option Explicit On
Option Strict On

Imports ValreRa.NetzFrame.Syztem

'''<exclude />
'''<exclude />
<System.Serializable()> _
Public Class ValidatingControlsManager

    Public Delegate Sub RequiredValidationsCompleteEventHandler()
    Public Event RequiredValidationsComplete As RequiredValidationsCompleteEventHandler
    ''' <summary>
    ''' This count is fixed during the Entered scan. With zero required controls,
    ''' RequiredValidationsComplete never fires, because only required controls raise
    ''' RequiredValidatated.
    ''' </summary>
    Private mintTotalValidationsRequired As Integer
    Private mintTotalValidations As Integer

#Region "   Methods: Constructors..."
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region "       Event Handlers..."
    Private Sub ValidatingControlsManager_Entered() Handles MyBase.Entered
        Dim int As Integer
        Dim intItemCountLessOne As Integer
        Dim Control As Control

        Try
            intItemCountLessOne = Controls.Count - 1
            For int = 0 To intItemCountLessOne
                Control = Controls.Item(int)
                ' The type name must match exactly, so a GroupBox subclass or a Panel is treated
                ' as a leaf and its children are not scanned.
                If Control.GetType.ToString = "System.Windows.Forms.GroupBox" Then
                    GroupBoxHookup(Control)
                ElseIf Not Control.Tag Is Nothing AndAlso Control.Tag.ToString = "Validating" Then
                    ' A control tagged "Validating" that is not a ValidatingUserControlZ makes
                    ' this cast throw. The catch reports it, and the remaining children are
                    ' skipped.
                    ControlHookUp(CType(Control, ValidatingUserControlZ))
                End If
            Next int
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "    Methods..."
    Private Sub GroupBoxHookup(ByVal Control As Control)
        Dim int As Integer
        Dim intItemCountLessOne As Integer
        Dim ControlChild As Control

        Try
            intItemCountLessOne = Control.Controls.Count - 1
            For int = 0 To intItemCountLessOne
                ControlChild = Control.Controls.Item(int)
                If ControlChild.GetType.ToString = "System.Windows.Forms.GroupBox" Then
                    GroupBoxHookup(ControlChild)
                ElseIf Not ControlChild.Tag Is Nothing AndAlso ControlChild.Tag.ToString = "Validating" Then
                    ControlHookUp(CType(ControlChild, ValidatingUserControlZ))
                End If
            Next int
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub ControlHookUp(ByRef Control As ValidatingUserControlZ)
        Try
            If Control.IsRequired Then mintTotalValidationsRequired += 1

            AddHandler Control.RequiredValidatated, AddressOf AddValidated
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub AddValidated(ByVal ControlName As String)
        Try
            mintTotalValidations += 1
            ' The test is equality, not at-least, so with 3 required controls the event fires
            ' once, on the third validation.
            If mintTotalValidationsRequired = mintTotalValidations Then RaiseEvent RequiredValidationsComplete()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub


    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        ' Handles this control's own Exception event, so each RaiseException(ex) above ends in
        ' Xception.Handler.
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
#End Region

End Class
