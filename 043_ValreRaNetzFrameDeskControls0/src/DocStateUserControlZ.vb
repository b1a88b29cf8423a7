' Implements a user control that holds a Doc and pushes it down to the nested child controls
' tagged "DocState", including those inside GroupBoxes at any depth. Assigning Doc stores it,
' hands it to each tagged child, raises SetDoc, and then clears the document's Changed flag.
' Updates flow back up the other way: a child's UpdateDoc replaces this control's document and is
' raised again to this control's own listeners. Leaving the control also raises UpdateDoc, so
' listeners get the current document once focus moves away.
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
<Serializable()> _
Partial Public Class DocStateUserControlZ

    Friend Event UpdateDoc(ByVal Doc As Doc)
    Public Event SetDoc()
    Private mobjDoc As Doc

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A Nothing value is ignored and the previous document is kept. Changed is cleared last, so
    ''' edits made by SetDoc handlers while loading the document do not leave it marked as changed.
    ''' </summary>
    Public Property Doc() As Doc
        Get
            Return mobjDoc
        End Get
        Set(ByVal Value As Doc)
            If Not (Value Is Nothing) Then
                Me.mobjDoc = Value
                SetControlsDoc(Value)
                RaiseEvent SetDoc()
                mobjDoc.Changed = False
            End If
        End Set
    End Property
    Public Sub RaiseSetDocEvent()
        Try
            RaiseEvent SetDoc()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only direct children are checked here. An exact GroupBox type is searched recursively, but
    ''' controls inside other containers are not visited. With 3 child controls, Count is 2 and
    ''' indices 0 to 2 are visited. With none, Count is -1 and the loop does not run.
    ''' </summary>
    Private Sub SetControlsDoc(ByVal Value As Doc)
        Dim intIndex As Integer
        Dim Count As Integer
        Dim Control As Control
        Try
            Count = Me.Controls.Count - 1
            For intIndex = 0 To Count
                Control = Me.Controls.Item(intIndex)
                If Control.GetType.ToString = "System.Windows.Forms.GroupBox" Then
                    PopDocGroupBox(Control, Value)
                ElseIf Not (Control.Tag Is Nothing) Then
                    ' A control tagged "DocState" must be a DocStateUserControlZ. Otherwise
                    ' DirectCast throws, and the Catch stops the whole loop, so later siblings are
                    ' skipped.
                    If Control.Tag.ToString = "DocState" Then
                        DirectCast(Control, DocStateUserControlZ).Doc = Value
                        ' Removing the handler before adding it keeps one subscription per child,
                        ' even when Doc is assigned several times.
                        RemoveHandler DirectCast(Control, DocStateUserControlZ).UpdateDoc, AddressOf DocStateUserControlZ_UpdateDoc
                        AddHandler DirectCast(Control, DocStateUserControlZ).UpdateDoc, AddressOf DocStateUserControlZ_UpdateDoc
                        DirectCast(Control, DocStateUserControlZ).RaiseSetDocEvent()
                    End If
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub PopDocGroupBox(ByVal Control As Control, ByVal Value As Doc)
        Dim intIndex As Integer
        Dim Count As Integer
        Dim ctrControl As Control
        Try
            Count = Control.Controls.Count - 1
            For intIndex = 0 To Count
                ctrControl = Control.Controls.Item(intIndex)
                If ctrControl.GetType.ToString = "System.Windows.Forms.GroupBox" Then
                    PopDocGroupBox(ctrControl, Value)
                ElseIf Not (ctrControl.Tag Is Nothing) Then
                    If ctrControl.Tag.ToString = "DocState" Then
                        DirectCast(ctrControl, DocStateUserControlZ).Doc = Value
                        RemoveHandler DirectCast(ctrControl, DocStateUserControlZ).UpdateDoc, AddressOf DocStateUserControlZ_UpdateDoc
                        AddHandler DirectCast(ctrControl, DocStateUserControlZ).UpdateDoc, AddressOf DocStateUserControlZ_UpdateDoc
                        DirectCast(ctrControl, DocStateUserControlZ).RaiseSetDocEvent()
                    End If
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the child's document as this control's own and raises it again. Nested controls
    ''' therefore pass an update up through each level.
    ''' </summary>
    Private Sub DocStateUserControlZ_UpdateDoc(ByVal Doc As Doc)
        mobjDoc = Doc
        RaiseEvent UpdateDoc(mobjDoc)
    End Sub
    Private Sub DocUserControlZ_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Raises the event even when no Doc has been assigned, in which case it passes Nothing.
        RaiseEvent UpdateDoc(mobjDoc)
    End Sub
    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
End Class
