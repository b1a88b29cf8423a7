' Provides an editing form for a document's "Assembly" section, with three text boxes and one
' combo box bound to the Type, DomainHost, Name and Interface keys. SetDoc copies stored values
' into the controls, and each control's TextChanged handler writes its value straight back to Doc,
' so Doc always holds the current edits. The Interface key is stored as "1", "2" or "3" and shown
' as a matching label, and the same mapping is used in both directions. CheckDoc guards the button
' that opens the document's file, and the OK, Apply and Cancel buttons hand off to the base class.
Option Explicit On 

Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Desk.Controls4
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Data.Validation

Namespace NetzFrame.FilezWriter.Desk

    <Serializable()> Partial Public Class WebzDeskFileForm

        Inherits OCADocStateMDIChild

#Region " Constructors "

        ''' <summary>
        ''' Builds the form with the base class's default setup. Any exception is passed to
        ''' RaiseException instead of escaping the constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Try
                'This call is required by the Windows Form Designer.
                InitializeComponent()

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Lets the base class take the caller location and document path before the designer
        ''' builds the controls. Failures go through RaiseException.
        ''' </summary>
        Public Sub New(ByVal CallerAssemblyLocation As String, ByVal DocPathFileName As String)
            MyBase.New(CallerAssemblyLocation, DocPathFileName)
            Try

                'This call is required by the Windows Form Designer.
                InitializeComponent()

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

        Private Sub WebzDeskFileForm_Loaded() Handles Me.Loaded
            Try
                ' The labels are added in the order of their stored codes 1, 2 and 3, the same
                ' order used by InterfaceText and BoxedComboBox1_TextChanged.
                Me.BoxedComboBox1.Items.Add("FormZ")
                Me.BoxedComboBox1.Items.Add("MDIParent")
                Me.BoxedComboBox1.Items.Add("SDIForm")
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Private Sub WebzDeskFileForm_SetDoc() Handles Me.SetDoc
            Try
                ' Doc.Str is always read with "-1" as its third argument, and a result of "-1" is
                ' taken to mean nothing is stored, so such a control keeps its current text.
                If Doc.Str("Assembly", "Type", "-1") <> "-1" Then
                    Me.BoxedTextBox1.Text = Doc.Str("Assembly", "Type", "-1")
                End If
                If Doc.Str("Assembly", "DomainHost", "-1") <> "-1" Then
                    Me.BoxedTextBox2.Text = Doc.Str("Assembly", "DomainHost", "-1")
                End If
                If Doc.Str("Assembly", "Name", "-1") <> "-1" Then
                    Me.BoxedTextBox3.Text = Doc.Str("Assembly", "Name", "-1")
                End If

                If Doc.Str("Assembly", "Interface", "-1") <> "-1" Then
                    ' Converts the stored code to its label, so a stored "2" shows as "MDIParent".
                    ' Any other stored value returns Nothing from InterfaceText.
                    Me.BoxedComboBox1.Text = Me.InterfaceText(Doc.Str("Assembly", "Interface", "-1"))
                End If


            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Maps a stored Interface code to the label shown in BoxedComboBox1. A value outside "1"
        ''' to "3" matches no case and the function returns Nothing.
        ''' </summary>
        Private Function InterfaceText(ByVal Number As String) As String
            Try
                Select Case Number
                    Case "1"
                        Return ("FormZ")
                    Case "2"
                        Return ("MDIParent")
                    Case "3"
                        Return ("SDIForm")
                End Select


            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function

        Private Sub OcaButtons1_OK() Handles OcaButtons1.OK

            Try
                OK_Event()
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Private Sub OcaButtons1_Apply() Handles OcaButtons1.Apply

            Try
                Apply_Event()
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Private Sub OcaButtons1_Cancel() Handles OcaButtons1.Cancel

            Try
                Cancel_Event()
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub


        Private Sub BoxedTextBox1_TextChanged(ByVal Text As String) Handles BoxedTextBox1.TextChanged

            Try

                ' Clears any status message left by an earlier failed CheckDoc before the new text
                ' is stored.
                RaiseMessage("", HorizontalAlignment.Center)
                Doc.Str("Assembly", "Type", "-1") = Text

            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Private Sub BoxedTextBox2_TextChanged(ByVal Text As String) Handles BoxedTextBox2.TextChanged

            Try

                RaiseMessage("", HorizontalAlignment.Center)
                Doc.Str("Assembly", "DomainHost", "-1") = Text

            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Private Sub BoxedTextBox3_TextChanged(ByVal Text As String) Handles BoxedTextBox3.TextChanged

            Try

                RaiseMessage("", HorizontalAlignment.Center)
                Doc.Str("Assembly", "Name", "-1") = Text

            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        Private Sub BoxedComboBox1_TextChanged(ByVal Text As String) Handles BoxedComboBox1.TextChanged

            Try

                RaiseMessage("", HorizontalAlignment.Center)
                ' Converts the chosen label back to its code, so choosing "SDIForm" stores "3".
                ' Text matching none of the three labels leaves the stored Interface value
                ' unchanged.
                Select Case Text
                    Case "FormZ"
                        Doc.Str("Assembly", "Interface", "-1") = "1"
                    Case "MDIParent"
                        Doc.Str("Assembly", "Interface", "-1") = "2"
                    Case "SDIForm"
                        Doc.Str("Assembly", "Interface", "-1") = "3"

                End Select

            Catch ex As Exception
                RaiseException(ex)
            End Try


        End Sub

        Friend Sub FormText()
            Try

                ' Friend, so other code can refresh the window title after the document's file
                ' name changes.
                Me.Text = "WebzDesk : Resource file {" & Doc.FileName(True) & "}"

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Checks the fields in form order and reports only the first one still at the "-1"
        ''' default or empty. Returns False if an exception is raised.
        ''' </summary>
        Private Function CheckDoc() As Boolean
            Try

                ' Type, DomainHost and Name count as blank when they are "-1" or empty.
                If Doc.Str("Assembly", "Type", "-1") = "-1" OrElse Doc.Str("Assembly", "Type", "-1") = "" Then
                    RaiseMessage("Type is blank.", HorizontalAlignment.Center)
                    Return (False)
                End If

                If Doc.Str("Assembly", "DomainHost", "-1") = "-1" OrElse Doc.Str("Assembly", "DomainHost", "-1") = "" Then
                    RaiseMessage("Domain Host is blank.", HorizontalAlignment.Center)
                    Return (False)
                End If

                If Doc.Str("Assembly", "Name", "-1") = "-1" OrElse Doc.Str("Assembly", "Name", "-1") = "" Then
                    RaiseMessage("Assembly Name is blank.", HorizontalAlignment.Center)
                    Return (False)
                End If

                ' Only "-1" is checked here, because the combo handler only ever stores "1", "2"
                ' or "3".
                If Doc.Str("Assembly", "Interface", "-1") = "-1" Then
                    RaiseMessage("Interface has not been selected.", HorizontalAlignment.Center)
                    Return (False)
                End If


                Return (True)

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Function

        Private Sub BoxedButton1_Click() Handles BoxedButton1.Click

            Try
                ' Opens the file only when Doc has a path and every field passes CheckDoc. For
                ' example, if Type is filled but DomainHost is "", the message "Domain Host is
                ' blank." is shown and nothing opens.
                If Me.Doc.FileOrPathFileName(False) IsNot Nothing Then
                    If Me.CheckDoc = True Then
                        ' Process.Start with a file path opens the file in the program associated
                        ' with it.
                        Process.Start(Me.Doc.FileOrPathFileName(False))
                    End If
                End If


            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Collects exceptions raised inside the four edit controls so they are reported the same
        ''' way as this form's own exceptions.
        ''' </summary>
        Private Sub Controls_Exception(ByVal Ex As Exception) Handles BoxedTextBox1.Exception, BoxedTextBox3.Exception, BoxedTextBox2.Exception, BoxedComboBox1.Exception
            RaiseException(Ex)

        End Sub

        ''' <summary>
        ''' Shows messages from the edit controls centred, using the same alignment as this form's
        ''' own messages.
        ''' </summary>
        Private Sub Controls_Message(ByVal What As String) Handles BoxedTextBox1.Message, BoxedTextBox3.Message, BoxedTextBox2.Message, BoxedComboBox1.Message
            RaiseMessage(What, HorizontalAlignment.Center)
        End Sub

    End Class

End Namespace
