Option Explicit On 

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.CodeDom.Compiler
Imports System.Collections.Specialized
Imports System.Reflection
Imports ValreRa.NetzFrame.Syztem

''' <summary>
''' Compile VB.Net Siurces
''' </summary>
<Serializable()> Public Class VBCompiler
	Inherits ObjectZ


	Private mobjCompilerResults As CompilerResults
	Private mobjCodeProvider As VBCodeProvider
	Private mobjCompiler As ICodeCompiler
	Private mstrCompilerResults As String
	Private mcolRefs As StringCollection

	Public Sub New()
		MyBase.new()
		mobjCodeProvider = New VBCodeProvider
		mcolRefs = New StringCollection
		mobjCompiler = mobjCodeProvider.CreateCompiler
		mcolRefs.Add("Microsoft.VisualBasic.dll")
	End Sub
    ''' <summary>
    ''' Get the Loaded Assembly
    ''' </summary>
    ''' <value>Read-Only</value>
	Public ReadOnly Property Load() As System.Reflection.Assembly
		Get
			Return mobjCompilerResults.CompiledAssembly
		End Get
	End Property
    ''' <summary>
    ''' Get the Compiler Result as a String
    ''' </summary>
    ''' <value>Read-Only</value>
    ''' <remarks>Contains Complie Date and Errors</remarks>
	Public ReadOnly Property CompilerResultString() As String
		Get
			Return mstrCompilerResults
		End Get
	End Property

    ''' <summary>
    ''' Get the Compiler Results
    ''' </summary>
    ''' <value>Read-Only</value>
	Public ReadOnly Property CompilerResults() As CompilerResults
		Get
			Return mobjCompilerResults
		End Get
	End Property
    ''' <summary>
    ''' Get or Set the CodeDOM Referances
    ''' </summary>
	Public Property References() As StringCollection
		Get
			Return mcolRefs
		End Get
		Set(ByVal Value As StringCollection)
			mcolRefs = Value
		End Set
	End Property

    ''' <summary>
    ''' Compile VB.Net Source
    ''' </summary>
    ''' <param name="Source">The Source code</param>
    ''' <param name="OutputFileName">The Dest. File</param>
    ''' <param name="Debug">Debug Compile</param>
    ''' <param name="Executable">Execitable Compile</param>
	Public Sub Compile(ByVal Source As System.Text.StringBuilder, ByVal OutputFileName As String, ByVal Debug As Boolean _
	 , ByVal Executable As Boolean)
		Dim objSB As New System.Text.StringBuilder
		objSB.Append("Imports Microsoft.VisualBasic" & vbNewLine)
		objSB.Append(Source)
		lCompile(objSB.ToString, OutputFileName, Debug, Executable)
	End Sub
    ''' <summary>
    ''' Compile VB.Net Source
    ''' </summary>
    ''' <param name="Source">The Source code as a string</param>
    ''' <param name="OutputFileName">The Dest. File</param>
    ''' <param name="Debug">Debug Compile</param>
    ''' <param name="Executable">Execitable Compile</param>
	Public Sub Compile(ByVal Source As String, ByVal OutputFileName As String, ByVal Debug As Boolean, ByVal Executable As Boolean)
		lCompile("Imports Microsoft.VisualBasic" & vbNewLine & Source, OutputFileName, Debug, Executable)
	End Sub
	Private Sub lCompile(ByVal Source As String, ByVal OutputFileName As String, ByVal Debug As Boolean, ByVal Executable As Boolean)
		Try
			Dim objParams As New CompilerParameters
			objParams.GenerateExecutable = Executable
			objParams.OutputAssembly = OutputFileName
			objParams.IncludeDebugInformation = Debug

			Dim intCount As Integer = mcolRefs.Count
			Dim x As Integer

			For x = 0 To intCount - 1
				objParams.ReferencedAssemblies.Add(mcolRefs(x))
			Next

			mobjCompilerResults = mobjCompiler.CompileAssemblyFromSource(objParams, Source)
			CatResults()
		Catch objExcp As Exception
			RaiseException(objExcp)
		End Try
	End Sub

	Private Sub CatResults()
		Dim colStrings As StringCollection = mobjCompilerResults.Output
		Dim intCount As Integer = colStrings.Count
		Dim x As Integer

		Dim sbAll As New System.Text.StringBuilder
		For x = 0 To intCount - 1
			sbAll.Append(colStrings.Item(x) + vbNewLine)
		Next

		Dim objErrs As CompilerErrorCollection = mobjCompilerResults.Errors
		Dim objErr As CompilerError
		Dim strNumber As String

		Dim sbErrors As New System.Text.StringBuilder

		If objErrs.Count = 0 Then
			sbAll = If(sbAll.Length = 0 _
			  , sbAll.Append("Compiled to: " + mobjCompilerResults.PathToAssembly + vbNewLine) _
			  , sbAll)
		Else
			sbAll = If(sbAll.Length = 0 _
			, sbAll.Append("Compilation Errors......................." & vbNewLine) _
			, sbAll)

			For Each objErr In objErrs
				Dim strTmp As String
				Dim str1 As String
				Dim str2 As String
				Dim strDes As String
				str1 = "Column:" & Str(objErr.Column)
				str2 = " Line:" & Str(objErr.Line)
				strNumber = " Number:" & objErr.ErrorNumber
				strDes = " Description:" & objErr.ErrorText
				strTmp = objErr.ToString
				strNumber = str1 + str2 + strNumber + strDes + strTmp
				sbErrors.Append(strNumber + vbNewLine)
			Next
		End If
		Dim strTest As String
		strTest = strNumber

		sbAll.Append(sbErrors)

		mstrCompilerResults = sbAll.ToString
	End Sub
End Class

<Serializable()> Public Class DynaCode
    ''' <summary>
    ''' Could Contain Last error from Syntax Errors
    ''' </summary>
	Public ErrorMessage As String
    ''' <summary>
    ''' Evaulate a Statement
    ''' </summary>
    ''' <param name="Statement">Dataview Selecty Statement With wild cards</param>
    ''' <returns>True or False</returns>
    ''' <remarks>Does NOT wrie to the error logs</remarks>
    ''' <example>Dim objDC as new DynaCode, bln as boolean
    '''             Bln = objDC.Evaluate(sbFilter.ToString)</example>
    Public Function Evaluate(ByVal Statement As String) As Boolean
        Try
            Dim objVBCProv As New VBCodeProvider()
            Dim objSrc As New System.Text.StringBuilder
            objSrc.Append("Public Class zlvEvaluate" & vbCrLf)
            objSrc.Append("Public Function Eval as boolean" & vbCrLf)
            objSrc.Append("If " + Statement + " Then " + vbCrLf)
            objSrc.Append("Return True" & vbCrLf)
            objSrc.Append("Else" & vbCrLf)
            objSrc.Append("Return False" & vbCrLf)
            objSrc.Append("End If " & vbCrLf)
            objSrc.Append("End Function " & vbCrLf)
            objSrc.Append("End Class " & vbCrLf)
            Dim objcp As ICodeCompiler = objVBCProv.CreateCompiler
            Dim objParams As New CompilerParameters
            objParams.IncludeDebugInformation = False
            objParams.GenerateInMemory = True
            objParams.ReferencedAssemblies.Add("System.dll")
            Dim objResults As CompilerResults = objcp.CompileAssemblyFromSource(objParams, objSrc.ToString)
            If objResults.Errors.HasErrors Then
                Dim sb As New System.Text.StringBuilder()
                Dim i As Integer
                For i = 0 To objResults.Errors.Count - 1
                    sb.Append(objResults.Errors(i).ToString & vbCrLf)
                Next
                Throw New Exception(sb.ToString)
            End If
            ' Now that you have a compiled assembly, you can instantiate
            Dim objAssy As Assembly = objResults.CompiledAssembly
            Dim zObj As Object = objAssy.CreateInstance("zlvEvaluate")
            Dim boolResult As Boolean = CBool(zObj.Eval())
            Return boolResult
        Catch objExcp As Exception
            ErrorMessage = objExcp.Message
            Return False
        End Try
    End Function
End Class
