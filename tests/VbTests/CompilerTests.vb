Imports System.IO
Imports ValreRa.NetzFrame.Code.Compiler

Public Class CompilerTests

    ''' <summary>Mono's VB code provider runs vbnc from PATH: the project's stand-in in stubs/vbnc.</summary>
    Shared Sub New()
        ' The path goes five folders up from the test's output folder to the project's stubs/vbnc.
        Dim lstrStub As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/vbnc"))
        ' The folder is prepended to PATH only when absent, so repeated runs in one process do not
        ' grow PATH, and it is found before any other vbnc.
        If Not Environment.GetEnvironmentVariable("PATH").Contains(lstrStub) Then
            Environment.SetEnvironmentVariable("PATH", lstrStub & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
    End Sub

    <Fact> Public Sub CompiledSourceLoadsAndEveryErrorIsReported()
        Dim c As New VBCompiler
        Dim lstrOut As String = NewFolder() & "Greeter.dll"
        c.Compile("Public Class Greeter" & vbNewLine & "Public Function Hello() As String" & vbNewLine & "Return UCase(""hi"")" & vbNewLine & "End Function" & vbNewLine & "End Class", lstrOut, False, False)
        Assert.StartsWith("Compiled to: " & lstrOut, c.CompilerResultString)
        ' The test loads the compiled assembly and calls Hello late-bound on an Object, so the
        ' file compiles only with Option Strict Off. UCase("hi") gives "HI".
        Dim lobjGreeter As Object = c.Load.CreateInstance("Greeter")
        Assert.Equal("HI", lobjGreeter.Hello())

        ' Both undeclared variables must appear in the result text, not only the first error.
        c.Compile("Module M" & vbNewLine & "Sub F()" & vbNewLine & "x = 1" & vbNewLine & "y = 2" & vbNewLine & "End Sub" & vbNewLine & "End Module", NewFolder() & "Bad.dll", False, False)
        Assert.Contains("'x' is not declared", c.CompilerResultString)
        Assert.Contains("'y' is not declared", c.CompilerResultString)
    End Sub

    <Fact> Public Sub EvaluateTellsWhetherTheConditionHolds()
        Dim d As New DynaCode
        ' "b" is within [a-c] and 1 < 2, so the condition is True. After the False case
        ' ErrorMessage stays Nothing.
        Assert.True(d.Evaluate("""b"" Like ""[a-c]"" And 1 < 2"))
        Assert.False(d.Evaluate("2 < 1"))
        Assert.Null(d.ErrorMessage)
        ' A condition that does not compile gives False rather than throwing, and the compiler's
        ' error number is in ErrorMessage.
        Assert.False(d.Evaluate("1 <"))
        Assert.Contains("BC30201", d.ErrorMessage)
    End Sub

End Class
