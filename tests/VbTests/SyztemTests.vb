Imports System.IO
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Security.Encryption
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Syztem.WebzDesk

''' <summary>
''' The report that Xception.Handler writes for every error that reaches it.
''' </summary>
Public Module ErrorReport
    Public ReadOnly Property PathFileName As String
        Get
            Return Environment.FindGACRoot() & "ValreRa.NetzFrame.Syztem.Error.nzex"
        End Get
    End Property
    Public Function Read() As String
        Return File.ReadAllText(PathFileName)
    End Function
End Module

Public Class XceptionTests

    <Fact> Public Sub HandlerWritesTheReportAndReturnsWithoutAShell()
        Dim info As New DeveloperInfo
        info.CompanyName = "Example Co"
        info.ErrorReportMessage = "Please send [this]"
        ' Thrown a call down, so that its stack trace has two frames, on lines of their own.
        Dim fail As Action = Sub() Throw New InvalidOperationException("a=b")
        Try
            fail()
        Catch ex As InvalidOperationException
            ' The lambda throws one call below this method, so the exception's stack trace gets
            ' two frames on separate lines before the handler writes the report to the file that
            ' ErrorReport reads.
            Xception.Handler(ex, info)
        End Try
        Dim lines As String() = File.ReadAllLines(ErrorReport.PathFileName)
        Assert.Equal(4, lines.Length)
        Assert.Equal("[ErrorReport]", lines(0))
        Assert.Equal("CompanyName=Example Co", lines(1))
        ' The square brackets in "[this]" do not appear raw in the value. They are written as the
        ' marker sequences shown, so the value holds no section brackets.
        Assert.StartsWith("ErrorReportMessage=Please send >^$#@BL_Replace&*()*<this>&#^!BR_Replace%*@!<", lines(2))
        ' Source is this test assembly. The "=" inside "a=b" is written as a marker sequence, so
        ' the entry has only one equals sign. The " | " separators divide the parts of the error
        ' text.
        Assert.StartsWith("ErrorText=Source: ValreRa.Tests.VB | Message: a>((&^@EQ_Replace!^#$&))<b |", lines(3))
        Assert.Contains("| Target Site: ", lines(3))
    End Sub

    <Fact> Public Sub MessageReportsNameTheirKind()
        ' This overload takes a plain message and an ExceptionType instead of an exception. Its
        ' report text names the type, then the message.
        Xception.Handler("Disk is full", ExceptionType.Warning)
        Assert.Contains("ErrorText=Exception type : Warning |Exception message : Disk is full", ErrorReport.Read())
    End Sub

    <Fact> Public Sub ShowErrorReportShowsTheErrorInItsWindow()
        Dim shown As String = Nothing
        ' The tick runs on the message loop while ShowErrorReport blocks. It closes the window so
        ' that the call returns, and polling every 200 ms lets the window open first.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' OpenForms is copied to an array because closing a form
                                    ' changes the collection during the loop.
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                        If TypeOf f Is ErrorReportForm AndAlso Not f.InvokeRequired Then
                                            closer.Stop()
                                            shown = f.Controls.OfType(Of RichTextBox).First.Text
                                            f.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Xception.ShowErrorReport(New ApplicationException("Printer offline"))
        Assert.Contains("Message: Printer offline", shown)
    End Sub

End Class

Public Class LocationTests

    <Fact> Public Sub LocationsNameTheFolderOfTheAssembly()
        Dim local As String = ValreRa.NetzFrame.Assembly.Local.Location
        ' The location ends in a backslash, so a file name can be appended directly.
        Assert.EndsWith("\", local)
        Assert.True(File.Exists(local & "ValreRa.NetzFrame.Assembly.Local.dll"))
        Dim syztem As String = Environment.Location(Environment.SyztemLocation.ExecutingAssembly)
        Assert.True(File.Exists(syztem & "ValreRa.NetzFrame.Syztem.dll"))
    End Sub

End Class

Public Class EncryptionTests

    <Fact> Public Sub TextComesBackFromItsCipher()
        Dim cipher As String = AlgorithmForText.Encrypt("Server=db;Pwd=secret", "k3y-0f-8")
        Assert.NotEqual("Server=db;Pwd=secret", cipher)
        Assert.Equal("Server=db;Pwd=secret", AlgorithmForText.Decrypt(cipher, "k3y-0f-8"))
        ' Empty text encrypts to empty text.
        Assert.Equal("", AlgorithmForText.Encrypt("", "k3y-0f-8"))
    End Sub

    <Fact> Public Sub SymmetricObjectsRaiseWhatTheModuleThrows()
        Dim algo As New Symmetric.AlgorithmForText2
        Dim raised As Exception = Nothing
        AddHandler algo.Exception, Sub(ex) raised = ex
        ' With a Nothing key the cipher can still be decrypted by a parameterless
        ' AlgorithmForText. Errors arrive through the Exception event, not as a throw.
        Dim cipher As String = algo.Encrypt("licence text", Nothing)
        Assert.Equal("licence text", New Symmetric.AlgorithmForText().Decrypt(cipher))
        Assert.Null(raised)
        ' A wrong key makes Decrypt return Nothing and raise a CryptographicException through the
        ' event.
        Assert.Null(algo.Decrypt(cipher, "another"))
        Assert.IsAssignableFrom(Of Security.Cryptography.CryptographicException)(raised)
    End Sub

    <Fact> Public Sub KeyFileGeneratorWritesAKeyOfTheGivenLength()
        Dim file As String = Path.Combine(Path.GetTempPath, "ValreRa.Tests.key")
        Dim gen As New Symmetric.KeyFileGenerator
        Dim messages As New List(Of String)
        Dim raised As Exception = Nothing
        AddHandler gen.Message, Sub(m) messages.Add(m)
        AddHandler gen.Exception, Sub(ex) raised = ex
        ' The second call writes over the same file. Its messages run "written", "replaced",
        ' "written", and the final key is 192 bits, which is 192 / 8 = 24 bytes.
        gen.Create(AlgorithmType.TripleDes, 128, file)
        gen.Create(AlgorithmType.TripleDes, 192, file)
        Assert.Equal(24, New FileInfo(file).Length)
        Assert.Equal(New String() {"TripleDes keyfile written to " & file, "TripleDes keyile : " & file & " has been replaced.", "TripleDes keyfile written to " & file}, messages.ToArray)
        ' The Null algorithm fails with a NullReferenceException, which is delivered through the
        ' Exception event.
        gen.Create(AlgorithmType.Null, 128, file)
        Assert.IsType(Of NullReferenceException)(raised)
        ' Des has a single legal key size, 64, returned as text.
        Assert.Equal(New String() {"64"}, KeyFileGenerator.LegalKeySizes(AlgorithmType.Des))
    End Sub

End Class
