' A settings form that shows a media document's values in four text boxes and a check box and
' writes each edit straight back into the document. When SetDoc fires, the media file name is read
' from the first section not named "$#Media_Desk#!", and the location, remote host, title and
' background-image flag come from that fixed section. OK, Apply and Cancel are passed to the base
' form, and the launch button validates with CheckDoc before opening the document's file. Handler
' errors are caught and passed to RaiseException rather than thrown on.
Option Explicit On
Option Strict On
Namespace NetzFrame.FilezWriter.Desk
<Serializable()> _
Public Class MediaDeskFileForm
    Inherits ValreRa.NetzFrame.Desk.OCADocStateMDIChild

    ''' <summary>
    ''' Section that holds Media_File; set on every SetDoc, and BoxedTextBox1 writes into it, so it
    ''' must be set before that box is edited.
    ''' </summary>
    Private mstrMediaSeriesName As String

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Sub New(ByVal CallerAssemblyLocation As String, ByVal DocPathFileName As String)
        MyBase.New(CallerAssemblyLocation, DocPathFileName)

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' "-1" marks a missing key, so a missing value leaves its text box as it was; the check box
    ''' always takes the stored flag, defaulting to unchecked.
    ''' </summary>
    Private Sub Form_SetDoc() Handles MyBase.SetDoc
        Try
            mstrMediaSeriesName = GetMediaSeriesName()
            If Doc.Str(mstrMediaSeriesName, "Media_File", "-1") <> "-1" Then BoxedTextBox1.Text = Doc.Str(mstrMediaSeriesName, "Media_File", "-1")
            If Doc.Str("$#Media_Desk#!", "Location", "-1") <> "-1" Then BoxedTextBox2.Text = Doc.Str("$#Media_Desk#!", "Location", "-1")
            If Doc.Str("$#Media_Desk#!", "RemoteDomainHost", "-1") <> "-1" Then BoxedTextBox3.Text = Doc.Str("$#Media_Desk#!", "RemoteDomainHost", "-1")
            If Doc.Str("$#Media_Desk#!", "Title", "-1") <> "-1" Then BoxedTextBox4.Text = Doc.Str("$#Media_Desk#!", "Title", "-1")
            CheckBox1.Checked = Doc.Bool("$#Media_Desk#!", "ShowBackGroundImage", False)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the first section in SectionList order that is not "$#Media_Desk#!", e.g. sections
    ''' {"$#Media_Desk#!", "Clips"} give "Clips"; with no other section the fixed default name is
    ''' used. After a caught error the function returns Nothing.
    ''' </summary>
    Private Function GetMediaSeriesName() As String
        Try
            Dim SectionList As String() = Doc.SectionList
            Dim strSection As String
            For Each strSection In SectionList
                If strSection <> "$#Media_Desk#!" Then Return strSection
            Next
            Return "NetzFrame_FilezWriter_Media"
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    Private Sub OcaButtons1_OK() Handles OcaButtons1.OK
        Try
            Me.OK_Event()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub OcaButtons1_Apply() Handles OcaButtons1.Apply
        Try
            Me.Apply_Event()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub OcaButtons1_Cancel() Handles OcaButtons1.Cancel
        Try
            Me.Cancel_Event()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub BoxedTextBox1_TextChanged(ByVal Text As String) Handles BoxedTextBox1.TextChanged
        Try
            ' Clears any message shown before the new text is stored.
            RaiseMessage("", HorizontalAlignment.Center)
            Doc.Str(mstrMediaSeriesName, "Media_File", "-1") = Text
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub BoxedTextBox2_TextChanged(ByVal Text As String) Handles BoxedTextBox2.TextChanged
        Try
            RaiseMessage("", HorizontalAlignment.Center)
            Doc.Str("$#Media_Desk#!", "Location", "-1") = Text
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub BoxedTextBox3_TextChanged(ByVal Text As String) Handles BoxedTextBox3.TextChanged
        Try
            RaiseMessage("", HorizontalAlignment.Center)
            Doc.Str("$#Media_Desk#!", "RemoteDomainHost", "-1") = Text
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub BoxedTextBox4_TextChanged(ByVal Text As String) Handles BoxedTextBox4.TextChanged
        Try
            RaiseMessage("", HorizontalAlignment.Center)
            Doc.Str("$#Media_Desk#!", "Title", "-1") = Text
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Friend Sub FormText()
        Try
            Text = "Media Desk : Resource file {" & Doc.FileName(True) & "}"
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both "-1" and "" count as blank, and the section name is looked up again here rather than
    ''' taken from the field. The second test fails only when location and remote host are both
    ''' blank: Location "" with RemoteDomainHost "-1" fails, while any non-blank Location passes.
    ''' After a caught error the result is False.
    ''' </summary>
    Private Function CheckDoc() As Boolean
        Try
            'check to make sure all FilezWriter & FilezReader required keys have values
            If Doc.Str(GetMediaSeriesName, "Media_File", "-1") = "-1" OrElse Doc.Str(GetMediaSeriesName, "Media_File", "-1") = "" Then
                RaiseMessage("Media File Name is blank.", HorizontalAlignment.Center)
                Return False
            ElseIf (Doc.Str("$#Media_Desk#!", "Location", "-1") = "-1" OrElse Doc.Str("$#Media_Desk#!", "Location", "-1") = "") And (Doc.Str("$#Media_Desk#!", "RemoteDomainHost", "-1") = "-1" OrElse Doc.Str("$#Media_Desk#!", "RemoteDomainHost", "-1") = "") Then
                RaiseMessage("Local File Location and Remote File Domain Host can't both be blank.", HorizontalAlignment.Center)
                Return False
            Else
                Return True
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing if the document has no file name; Apply_Event runs before validation, and the
    ''' path goes to Process.Start only when CheckDoc passes.
    ''' </summary>
    Private Sub BoxedButton1_Click() Handles BoxedButton1.Click
        Try
            If Doc.FileOrPathFileName(False) Is Nothing Then Exit Sub
            Apply_Event()
            If CheckDoc() Then
                Process.Start(Doc.FileOrPathFileName(False))
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Try
            Doc.Bool("$#Media_Desk#!", "ShowBackGroundImage", False) = CheckBox1.Checked
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all four boxes, so their errors reach the form the same way as the form's
    ''' own.
    ''' </summary>
    Private Sub BoxedTextBox_Exception(ByVal Ex As Exception) Handles BoxedTextBox1.Exception, BoxedTextBox2.Exception, BoxedTextBox3.Exception, BoxedTextBox4.Exception
        RaiseException(Ex)
    End Sub

    ''' <summary>
    ''' Messages from any box are shown centred, as the form's own messages are.
    ''' </summary>
    Private Sub BoxedTextBox_Message(ByVal What As String) Handles BoxedTextBox1.Message, BoxedTextBox2.Message, BoxedTextBox3.Message, BoxedTextBox4.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub
End Class
End Namespace
