' Decrypts protected text files passed on the command line and shows the plain text in the form's
' rich text box. At load, each argument containing ".dszf" is opened as a settings file, and its
' Security/Algo value picks the decryptor. Algo "1", or Algo "2" without the PrivateKey flag,
' decrypts Security/1 at once. With the flag set, the form shows a key panel, and the Button1
' handler decrypts using the typed key. Errors from the form and from both decryptors go through
' RaiseException.
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Desk
Imports ValreRa.NetzFrame.Syztem

<Serializable()> Public Class FileReaderForm
    Inherits SDIForm

    Public Enum GUISet
        Null
        PrivateKey
        Reset
    End Enum
    ''' <summary>
    ''' Declared WithEvents so the decryptors' Exception events reach the handlers below.
    ''' </summary>
    Dim WithEvents mobjAlgo1 As Encryption.Symmetric.AlgorithmForText
    Dim WithEvents mobjAlgo2 As Encryption.Symmetric.AlgorithmForText2
    ''' <summary>
    ''' Holds the last matching file opened at load; Button1_Click reads it later.
    ''' </summary>
    Dim mobjIni As HardDrive.InitZFile

    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New FileReaderForm)
    End Sub

    Public Sub New()
        MyBase.New(Assembly.Local.Location)
        InitializeComponent()

    End Sub

    Private Sub FileReaderForm_Loaded() Handles MyBase.Loaded
        Try
            For Each Argument As String In CommandLineArgs
                ' This is a substring test, so an argument such as "notes.dszf.old" also
                ' qualifies.
                If InStr(Argument, ".dszf") > 0 Then
                    mobjIni = New HardDrive.InitZFile(Argument, False)
                    mobjIni.Open(HardDrive.FileOpenMode.Null)
                    If mobjIni.Str("Security", "Algo") = "1" Then
                        mobjAlgo1 = New Encryption.Symmetric.AlgorithmForText
                        ShowText(mobjAlgo1.Decrypt(mobjIni.Str("Security", "1")))
                    ElseIf mobjIni.Str("Security", "Algo") = "2" Then
                        ' The key is requested but the loop goes on, so a later matching argument
                        ' replaces mobjIni.
                        If mobjIni.Bool("Security", "PrivateKey") Then
                            SetGUI(GUISet.PrivateKey)
                        Else
                            mobjAlgo2 = New Encryption.Symmetric.AlgorithmForText2
                            ' Nothing is passed as the key because this file needs no user key.
                            ShowText(mobjAlgo2.Decrypt(mobjIni.Str("Security", "1"), Nothing))
                        End If
                    Else
                        Throw New Exception("Security file format (Algo) error.")
                    End If
                End If

            Next Argument

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

    Private Sub SetGUI(ByVal GUISet As GUISet)
        Try
            Select Case GUISet
                Case GUISet.PrivateKey
                    GroupBox1.Enabled = True
                    GroupBox1.Visible = True
                    TextBox1.Focus()

                Case GUISet.Reset
                    GroupBox1.Enabled = False
                    GroupBox1.Visible = False

                ' GUISet.Null lands here and is reported as an error.
                Case Else
                    Throw New Exception("GUISet case error.")

            End Select

        Catch ex As Exception
            RaiseException(ex)

        End Try

    End Sub

    Private Sub ShowText(ByVal Text As String)
        Try
            ' Results are appended, so text from several files accumulates.
            If Not Text Is Nothing Then
                Me.EditRichTextBox1.AppendText(Text)

            End If

        Catch ex As Exception
            RaiseException(ex)

        End Try

    End Sub

    Private Sub mobjAlgo1_Exception(ByVal Ex As System.Exception) Handles mobjAlgo1.Exception
        Me.RaiseException(Ex)

    End Sub

    Private Sub mobjAlgo2_Exception(ByVal Ex As System.Exception) Handles mobjAlgo2.Exception
        Me.RaiseException(Ex)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            mobjAlgo2 = New Encryption.Symmetric.AlgorithmForText2
            SetGUI(GUISet.Reset)
            ' Surrounding whitespace is trimmed from the typed key.
            ShowText(mobjAlgo2.Decrypt(mobjIni.Str("Security", "1"), TextBox1.Text.Trim))

        Catch ex As Exception
            RaiseException(ex)

        End Try

    End Sub
End Class
