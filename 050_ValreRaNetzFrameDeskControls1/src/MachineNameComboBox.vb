' Lists network machine names by running a hidden cmd.exe, typing "net view" and then "exit" into
' it, and reading all of its output. Each output line containing "\\" loses its first two
' characters, is trimmed and is added to the combo box. Picking an entry raises MachineSelected
' with the text before the first space. Errors go to RaiseException, and the base Exception event
' is forwarded to Xception.Handler.
Option Strict On

Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class MachineNameComboBox
    Inherits UserControlZ


#Region " Constructor "
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            Me.InitializeComponent()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
#End Region


#Region " MachineNameComboBox_Load "
    Private Sub MachineNameComboBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Proc As System.Diagnostics.Process = New System.Diagnostics.Process
            Proc.StartInfo.FileName = "cmd.exe"
            ' Stream redirection requires UseShellExecute to be False; CreateNoWindow keeps the
            ' console hidden.
            Proc.StartInfo.UseShellExecute = False
            Proc.StartInfo.CreateNoWindow = True
            Proc.StartInfo.RedirectStandardInput = True
            Proc.StartInfo.RedirectStandardOutput = True
            Proc.StartInfo.RedirectStandardError = True
            Proc.Start()
            Dim Input As System.IO.StreamWriter = Proc.StandardInput
            ' AutoFlush sends each command to cmd as soon as it is written, not when the writer is
            ' closed.
            Input.AutoFlush = True
            Dim Output As System.IO.StreamReader = Proc.StandardOutput
            Dim Err As System.IO.StreamReader = Proc.StandardError
            Input.Write("net view" & System.Environment.NewLine)
            ' Without "exit", cmd would wait for more input and ReadToEnd below would never
            ' return.
            Input.Write("exit" & System.Environment.NewLine)
            Dim str As String = Output.ReadToEnd()
            ' Killing only when the process is still running, and catching both exceptions, covers
            ' cmd ending between the check and the Kill call.
            If Not Proc.HasExited Then
                Try
                    Proc.Kill()
                Catch exitedEx As System.InvalidOperationException
                    ' cmd ended between the check and the call.
                Catch exitingEx As System.ComponentModel.Win32Exception
                    ' cmd was already terminating.
                End Try
            End If
            Input.Close()
            Output.Close()
            Err.Close()
            Proc.Close()

            ' Only LF is split on, so each line keeps a trailing CR; the Trim below removes it.
            Dim lines As String() = str.Split(New Char() {ControlChars.Lf})
            For Each ln As String In lines
                If (ln.IndexOf("\\") <> -1) Then
                    ' The first two characters are dropped wherever "\\" appears. For example,
                    ' "\\HOST1    note" followed by CR becomes "HOST1    note" after the Trim.
                    Dim strServer As String = ln.Remove(0, 2)
                    Me.ComboBox1.Items.Add(strServer.Trim)
                End If
            Next
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try

    End Sub
#End Region


#Region " MachineNameComboBox_SelectedIndexChanged "
    Public Event MachineSelected(ByVal MachineName As String)

    Private Sub MachineNameComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            If Me.ComboBox1.SelectedItem Is Nothing Then Exit Sub
            ' Splitting on a space keeps only the name, so the entry "HOST1    note" raises
            ' "HOST1".
            Dim ArrayOfWords() As String = CStr(Me.ComboBox1.SelectedItem).Split(CChar(" "))
            RaiseEvent MachineSelected(ArrayOfWords(0))
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
#End Region


    Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub

End Class
