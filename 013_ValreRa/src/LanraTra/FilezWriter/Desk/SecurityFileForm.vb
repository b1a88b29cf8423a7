Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Desk.Controls1
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Security.Encryption.Symmetric

Namespace LanraTra.FilezWriter.Desk
    <Serializable()> Public Class SecurityFileForm
        Inherits OCADocStateMDIChild

        Private WithEvents mobjAlgo As AlgorithmForText2
        Private WithEvents mobjMessageCatcher As MessageCatcher

#Region " Windows Form Designer generated code "

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            Try
                InitializeComponent()

                '  Add any initialization after the InitializeComponent() call

                mobjMessageCatcher = New MessageCatcher

            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Public Sub New(ByVal CallerAssemblyLocation As String, ByVal DocPathFileName As String)
            MyBase.New(CallerAssemblyLocation, DocPathFileName)

            'This call is required by the Windows Form Designer.
            Try
                InitializeComponent()

                '  Add any initialization after the InitializeComponent() call

                mobjMessageCatcher = New MessageCatcher

            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

#End Region

        Private Sub SecurityFileForm_SetState() Handles MyBase.SetState
            Try
                Me.BoxedTextBox1.Text = State("Client").Str("SecurityFileForm", "TextBox1_Text")
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Sub SecurityFileForm_SetDoc() Handles MyBase.SetDoc
            Try
                If Me.Doc.Str("Security", "1", "-1") <> "-1" Then
                    ' A text that the key cannot decrypt stays in the document until the message is edited.
                    Dim Message As String = Me.DecryptText(Me.Doc.Str("Security", "1", "-1"))
                    If Message IsNot Nothing Then Me.EditRichTextBox1.Text = Message
                End If

            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Sub EditTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EditRichTextBox1.TextChanged
            Try
                Me.RaiseMessage("", HorizontalAlignment.Center)

                ' A text that could not be encrypted leaves the stored text as it was.
                Dim Cipher As String = Me.EncryptText(CType(sender, EditRichTextBox).Text.Trim)
                If Cipher IsNot Nothing Then Me.Doc.Str("Security", "1", "-1") = Cipher
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Friend Sub FormText()
            Try
                Me.Text = "LanraTra : Security file {" & Me.Doc.FileName(True) & "}"
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Sub OK() Handles OcaButtons1.OK
            Try
                EditTextChanged(Me.EditRichTextBox1, Nothing)
                MyBase.OK_Event()
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Sub Apply() Handles OcaButtons1.Apply
            Try
                EditTextChanged(Me.EditRichTextBox1, Nothing)
                MyBase.Apply_Event()
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Sub Cancel() Handles OcaButtons1.Cancel
            Try
                MyBase.Cancel_Event()
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Function EncryptText(ByVal Text As String) As String
            Try
                Me.Doc.Str("Security", "Algo") = "2"

                Dim fPrivateKey As Boolean = CType(IIf(Me.BoxedTextBox1.Text.Trim <> "", True, False), Boolean)

                Me.Doc.Bool("Security", "PrivateKey") = fPrivateKey

                If fPrivateKey Then
                    Return Algo.Encrypt(Text, Me.BoxedTextBox1.Text.Trim)
                Else
                    Return Algo.Encrypt(Text, Nothing)
                End If
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Function

        Private Function DecryptText(ByVal Text As String) As String
            Try
                If Text <> "" Then

                    Dim PrivateKey As String = Me.State("Client").Str("SecurityFileForm", "TextBox1_Text")

                    Return Algo.Decrypt(Text, PrivateKey)
                End If
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Function

        Private ReadOnly Property Algo() As AlgorithmForText2
            Get
                Try
                    If mobjAlgo Is Nothing Then
                        mobjAlgo = New AlgorithmForText2
                    End If

                    Return mobjAlgo
                Catch Ex As Exception
                    MyBase.RaiseException(Ex)
                End Try
            End Get
        End Property

        Private Sub mobjAlgo_Exception(ByVal Ex As Exception) Handles mobjAlgo.Exception
            mobjMessageCatcher.Listen(Ex)
        End Sub

        Private Sub mobjAlgo_Message(ByVal What As String) Handles mobjAlgo.Message
            MyBase.RaiseMessage(What, HorizontalAlignment.Center)
        End Sub

        Private Sub mobjMessageCatcher_Exception(ByVal Ex As System.Exception) Handles mobjMessageCatcher.Exception
            Try
                MyBase.RaiseException(Ex)
            Catch Exc As Exception
                MyBase.RaiseException(Exc)
            End Try
        End Sub

        Private Sub mobjMessageCatcher_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ExceptionType) Handles mobjMessageCatcher.ExceptionMessage
            Try
                MyBase.RaiseException(ErrorMessage, ExceptionType)
            Catch Exc As Exception
                MyBase.RaiseException(Exc)
            End Try
        End Sub

        Private mintAlgoRoute As Int16

        Private Sub TextBox1_TextChanged(ByVal aText As String) Handles BoxedTextBox1.TextChanged
            Try
                Me.RaiseMessage("", HorizontalAlignment.Center)
                If aText <> "" Then
                    Me.Doc.Bool("Security", "PrivateKey") = True
                Else
                    Me.Doc.Bool("Security", "PrivateKey") = False
                End If
                Me.State("Client").Str("SecurityFileForm", "TextBox1_Text") = aText
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Function CheckDoc() As Boolean
            Try
                If Me.Doc.Str("Security", "1", "-1") = "-1" Then
                    Me.RaiseMessage("Message is blank.", HorizontalAlignment.Center)
                    Return False
                End If

                If Me.Doc.Str("Security", "Algo", "-1") <> "2" Then
                    Me.RaiseMessage("File format is bad. [1]", HorizontalAlignment.Center)
                    Return False
                End If

                If Me.Doc.Str("Security", "PrivateKey", "-1") = "-1" Then
                    Me.RaiseMessage("File format is bad. [2]", HorizontalAlignment.Center)
                    Return False
                End If

                Return True

            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Function

        Private Sub BoxedButton1_Click() Handles BoxedButton1.Click
            Try
                If Me.Doc.Changed Then
                    Me.Apply()
                End If

                If Me.Doc.FileOrPathFileName(False) IsNot Nothing Then
                    If CheckDoc() Then
                        Diagnostics.Process.Start(Me.Doc.FileOrPathFileName(False))
                    End If
                End If
            Catch Ex As Exception
                MyBase.RaiseException(Ex)
            End Try
        End Sub

        Private Sub BoxedTextBox1_Exception(ByVal Ex As System.Exception) Handles BoxedTextBox1.Exception
            MyBase.RaiseException(Ex)
        End Sub

        Private Sub BoxedTextBox1_Message(ByVal What As String) Handles BoxedTextBox1.Message
            MyBase.RaiseMessage(What, HorizontalAlignment.Center)
        End Sub
    End Class
End Namespace
