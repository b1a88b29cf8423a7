' A form that loads a Doc file, hands it to the document-aware controls it contains, and guards
' against closing with unsaved changes. After the base state loads, ImLoaded walks the control
' tree and gives the Doc to each control tagged "DocState", then raises SetDoc and clears the
' Changed flag. OK and Apply save the Doc, and Cancel discards the Changed mark. Closing a changed
' Doc is cancelled and a Yes/No/Cancel question is raised through DocHasChanged; the answer comes
' back through mobjYNCMessageWrapper_Received.
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Desk.Controls0

Namespace ValreRa.NetzFrame.Desk
<Serializable()> Public Class OCADocStateMDIChild
    Inherits OCAStateMDIChild

    ''' <summary>
    ''' No Doc is created here, so ImLoaded, Closing and Cancel skip all document work for a form
    ''' built this way.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.mobjDoc = New Doc(CallerAssemblyLocation & "NetzFrameDoc.zfd")
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String, ByVal DocPathFileName As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.mobjDoc = New Doc(DocPathFileName)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Protected Friend Overrides Sub ImLoaded()
        Try
            ' SetState comes first, so that SetDoc finds the controls that the state fills.
            MyBase.ImLoaded()
            If Me.mobjDoc Is Nothing = False Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                If Me.mbooPopDocControls Then SetControlsDoc(Me, Me.mobjDoc)
                RaiseEvent SetDoc()
                ' Clears Changed after the controls and SetDoc handlers have been filled, so a
                ' freshly loaded document starts out unchanged and closing does not prompt.
                Me.mobjDoc.Changed = False
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Protected Event SetDoc()
    Private mobjDoc As Doc
    ''' <summary>
    ''' Off by default, so controls are only filled when the owner sets PopDocControls before the
    ''' form loads.
    ''' </summary>
    Private mbooPopDocControls As Boolean
    Friend Event DocHasChanged(ByVal YNCMessageWrapper As YNCMessageWrapper)

    Public Property PopDocControls() As Boolean
        Get
            Return Me.mbooPopDocControls
        End Get
        Set(ByVal Value As Boolean)
            Me.mbooPopDocControls = Value
        End Set
    End Property

    ''' <summary>
    ''' Depth-first walk: a control tagged "DocState" must be a DocStateUserControlZ; it gets the
    ''' Doc and its own SetDoc event, and its children are still searched too.
    ''' </summary>
    Private Sub SetControlsDoc(ByVal Control As Control, ByVal Value As Doc)
        Try
            If Me.mbooPopDocControls = False Then Exit Sub
            ' Leaf controls end the recursion.
            If Control.Controls.Count < 1 Then Exit Sub
            Dim x As Integer
            Dim ctrl As Control
            For x = 0 To Control.Controls.Count - 1
                ctrl = Control.Controls(x)
                If ctrl.Tag IsNot Nothing AndAlso ctrl.Tag.ToString = "DocState" Then
                    CType(ctrl, DocStateUserControlZ).Doc = Value
                    CType(ctrl, DocStateUserControlZ).RaiseSetDocEvent()
                End If
                SetControlsDoc(ctrl, Value)
            Next
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public ReadOnly Property Doc() As Doc
        Get
            Try
                Return Me.mobjDoc
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Overridable so a subclass can change what OK, Apply and the Yes answer do, since all three
    ''' save through here.
    ''' </summary>
    Public Overridable Sub SaveDoc()
        Try
            Me.Doc.WriteToDisk()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public Sub SaveAsDoc(ByVal SaveAsPathFileName As String)
        Try
            ' WriteToDisk writes over any file at the target path, so the old file is not deleted
            ' first and stays if the file cannot be opened for writing.
            Me.Doc.FileOrPathFileName = SaveAsPathFileName
            Me.Doc.WriteToDisk()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub OCADocStateMDIChild_OK() Handles Me.OK
        Try
            SaveDoc()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub OCADocStateMDIChild_Apply() Handles Me.Apply
        Try
            SaveDoc()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub OCADocStateMDIChild_Cancel() Handles Me.Cancel
        ' Dropping the Changed mark lets the Close that follows Cancel in the base form go through
        ' without the save question.
        If Me.Doc Is Nothing = False Then Me.Doc.Changed = False
    End Sub

    Private Sub OCADocStateMDIChild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If Me.Doc Is Nothing = False AndAlso Me.Doc.Changed Then
                ' Closing is stopped until the user answers; the answer handler below closes the
                ' form again itself.
                e.Cancel = True
                RaiseEvent DocHasChanged(Me.mobjYNCMessageWrapper)
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub mobjYNCMessageWrapper_Received(ByVal YNC As YNC) Handles mobjYNCMessageWrapper.Received
        Try
            Select Case YNC
                ' After Yes or No, Changed is False, so the second Close passes the Closing check
                ' above.
                Case YNC.Yes
                    SaveDoc()
                    Me.Doc.Changed = False
                    Me.Close()
                Case YNC.No
                    Me.Doc.Changed = False
                    Me.Close()
                Case YNC.Cancel
                    ' Cancel leaves the form open and keeps it in front of other windows.
                    Me.TopMost = True
            End Select
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

End Class
End Namespace
