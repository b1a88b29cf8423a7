#Region "Imports"
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Syztem
#End Region

Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>
    ''' A text file read and written as lines. Open reads it into Strings and WriteToDisk writes them
    ''' back; opened in Append mode, what is appended goes to the end of the file at once.
    ''' </summary>
    <Serializable()> _
    Public Class TextFile
        Inherits ObjectZ

#Region "     Constructors"

        Public Sub New(ByVal PathFileName As String)
            MyBase.New()
            mstrPathFileName = PathFileName
        End Sub

#End Region

#Region "     Private"

        Private mstrPathFileName As String
        Private mcolStrings As New StringCollection
        Private mbooAppend As Boolean

#End Region

#Region "     Properties"

        ''' <summary>The lines read by Open; set in Append mode, they are also appended to the file.</summary>
        Public Property Strings() As StringCollection
            Get
                Return mcolStrings
            End Get
            Set(ByVal Value As StringCollection)
                If mbooAppend Then
                    For Each lstrLine As String In Value
                        Me.Append(lstrLine)
                    Next
                Else
                    mcolStrings = Value
                End If
            End Set
        End Property

        ''' <summary>The lines of the file as it stands on disk.</summary>
        Public ReadOnly Property Lines() As String()
            Get
                Return IO.File.ReadAllLines(mstrPathFileName)
            End Get
        End Property

        ''' <summary>The lines read by Open, each ended by a carriage return and line feed.</summary>
        Public ReadOnly Property AsStringBuilderWithCrLfs() As System.Text.StringBuilder
            Get
                Dim lobjText As New System.Text.StringBuilder
                For Each lstrLine As String In mcolStrings
                    lobjText.Append(lstrLine & vbCrLf)
                Next
                Return lobjText
            End Get
        End Property

#End Region

#Region "     Methods"

        ''' <summary>
        ''' Reads the file into Strings. The create modes and Append make a missing file; the others
        ''' throw FileNotFoundException for it.
        ''' </summary>
        Public Sub Open(Optional ByVal aFileOpenMode As FileOpenMode = FileOpenMode.Open)
            If Not IO.File.Exists(mstrPathFileName) Then
                Select Case aFileOpenMode
                    Case FileOpenMode.OpenOrCreateAndOpen, FileOpenMode.OpenOrCreate, FileOpenMode.Append
                        IO.File.WriteAllText(mstrPathFileName, "")
                    Case Else
                        Throw New IO.FileNotFoundException("Text file not found.", mstrPathFileName)
                End Select
            End If
            mcolStrings = New StringCollection
            mcolStrings.AddRange(IO.File.ReadAllLines(mstrPathFileName))
            mbooAppend = (aFileOpenMode = FileOpenMode.Append)
        End Sub

        ''' <summary>Adds the line to Strings and to the end of the file.</summary>
        Public Sub Append(ByVal Line As String)
            IO.File.AppendAllText(mstrPathFileName, Line & System.Environment.NewLine)
            mcolStrings.Add(Line)
        End Sub

        ''' <summary>Writes the file anew with the one line.</summary>
        Public Sub WriteOneLine(ByVal Line As String)
            IO.File.WriteAllText(mstrPathFileName, Line & System.Environment.NewLine)
            mcolStrings = New StringCollection
            mcolStrings.Add(Line)
        End Sub

        Public Function WriteToDisk() As Boolean
            Dim larrLines(mcolStrings.Count - 1) As String
            mcolStrings.CopyTo(larrLines, 0)
            IO.File.WriteAllLines(mstrPathFileName, larrLines)
            Return True
        End Function

#End Region

    End Class

End Namespace
