Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Security.Encryption
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>
    ''' A settings file of [Section] headers and Element=Value lines. Open reads it into memory,
    ''' the properties read and change it there, and WriteToDisk writes it back. Section and element
    ''' names match without regard to case, as in Windows ini files. A value read or written as
    ''' encrypted goes through AlgorithmForText with its default key.
    ''' </summary>
    <Serializable()> Public Class InitZFile
        Inherits ObjectZ

#Region "Constructors"

        ''' <param name="CreateIfMissing">True creates the file, empty, when it does not exist yet.</param>
        Public Sub New(ByVal FileOrPathFileName As String, ByVal CreateIfMissing As Boolean)
            MyBase.New()
            mstrFileOrPathFileName = FileOrPathFileName
            ' Writes an empty file only when none exists, so an existing file is never
            ' overwritten. Nothing is read into memory until Open.
            If CreateIfMissing AndAlso Not IO.File.Exists(FileOrPathFileName) Then IO.File.WriteAllText(FileOrPathFileName, "")
        End Sub

#End Region

#Region "Variables"

        ''' <summary>
        ''' Used as given, so a relative name resolves against the process's current directory in
        ''' every IO call.
        ''' </summary>
        Private mstrFileOrPathFileName As String
        ''' <summary>
        ''' Section name to an OrderedDictionary of element name to value, both in file order. Each
        ''' file and each section compares with a comparer of its own: Mono's SOAP formatter, which
        ''' remoting uses to send settings files (several at once in the admin desk's ServerInfo),
        ''' cannot rebuild dictionaries that share one.
        ''' </summary>
        Private mobjSections As New OrderedDictionary(StringComparer.Create(Globalization.CultureInfo.InvariantCulture, True))

#End Region

#Region "File"

        Public Property FileOrPathFileName(Optional ByVal GetWithoutSuffix As Boolean = False) As String
            Get
                ' Drops the extension, so "C:\cfg\app.ini" gives "C:\cfg\app". The setter only
                ' renames the target and leaves the loaded sections as they are.
                If GetWithoutSuffix AndAlso mstrFileOrPathFileName IsNot Nothing Then Return IO.Path.ChangeExtension(mstrFileOrPathFileName, Nothing)
                Return mstrFileOrPathFileName
            End Get
            Set(ByVal Value As String)
                mstrFileOrPathFileName = Value
            End Set
        End Property

        Public ReadOnly Property FileName(Optional ByVal GetWithoutSuffix As Boolean = False) As String
            Get
                Dim lstrName As String = FileOrPathFileName(GetWithoutSuffix)
                ' Keeps the text after the last \ or /, so "cfg/app.ini" gives "app.ini". With
                ' neither separator, -1 + 1 = 0 keeps the whole name.
                Return lstrName.Substring(lstrName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            End Get
        End Property

        ''' <summary>
        ''' Reads the file into memory. The create modes make a missing file; the others throw
        ''' FileNotFoundException for it.
        ''' </summary>
        Public Sub Open(Optional ByVal aFileOpenMode As FileOpenMode = FileOpenMode.Open)
            ' Clears the sections first, so reopening drops unsaved changes and an Open that
            ' throws leaves the object empty.
            mobjSections.Clear()
            If Not IO.File.Exists(mstrFileOrPathFileName) Then
                Select Case aFileOpenMode
                    ' These four modes create an empty file. Every other mode throws
                    ' FileNotFoundException for a missing file.
                    Case FileOpenMode.OpenOrCreateAndOpen, FileOpenMode.OpenOrCreate, FileOpenMode.Append, FileOpenMode.OpenRandomAccess
                        IO.File.WriteAllText(mstrFileOrPathFileName, "")
                    Case Else
                        Throw New IO.FileNotFoundException("Settings file not found.", mstrFileOrPathFileName)
                End Select
            End If
            ' Element lines before the first header are stored under an empty section name, which
            ' WriteToDisk later writes back as a [] header.
            Dim lstrSection As String = ""
            For Each lstrLine As String In IO.File.ReadAllLines(mstrFileOrPathFileName)
                lstrLine = lstrLine.Trim
                ' A header is a trimmed line in square brackets, so "[ Db ]" becomes section "Db".
                ' A repeated header reuses the existing section, and its elements merge into it.
                If lstrLine.StartsWith("[") AndAlso lstrLine.EndsWith("]") Then
                    lstrSection = lstrLine.Substring(1, lstrLine.Length - 2).Trim
                    If Section(lstrSection) Is Nothing Then mobjSections.Add(lstrSection, New OrderedDictionary(StringComparer.Create(Globalization.CultureInfo.InvariantCulture, True)))
                ElseIf lstrLine.IndexOf("="c) > 0 Then
                    Value(lstrSection, lstrLine.Substring(0, lstrLine.IndexOf("="c)).Trim) = lstrLine.Substring(lstrLine.IndexOf("="c) + 1).Trim
                End If
            Next
        End Sub

        Public Function WriteToDisk() As Boolean
            ' Writes back to the path the object was opened from.
            Return WriteToDisk(mstrFileOrPathFileName)
        End Function

        ''' <summary>
        ''' A location (a folder ending in a path separator) gets the file's own name.
        ''' </summary>
        Public Function WriteToDisk(ByVal PathFileName As String) As Boolean
            ' A path ending in a separator gets FileName appended, so "D:\bak\" plus "app.ini"
            ' becomes "D:\bak\app.ini".
            If PathFileName.EndsWith("\") OrElse PathFileName.EndsWith("/") Then PathFileName &= FileName
            Dim lobjLines As New List(Of String)
            ' Writes sections and elements in memory order, one line each. Dropped lines and blank
            ' lines are not reproduced, and an empty section writes only its header.
            For Each lobjSection As DictionaryEntry In mobjSections
                lobjLines.Add("[" & CStr(lobjSection.Key) & "]")
                For Each lobjElement As DictionaryEntry In CType(lobjSection.Value, OrderedDictionary)
                    lobjLines.Add(CStr(lobjElement.Key) & "=" & CStr(lobjElement.Value))
                Next
            Next
            ' Replaces the whole file. An IO failure throws rather than returning False, so True
            ' is the only value returned.
            IO.File.WriteAllLines(PathFileName, lobjLines)
            Return True
        End Function

#End Region

#Region "Values"

        ''' <summary>
        ''' The stored text, or Nothing when the element is not there.
        ''' </summary>
        Public Property Value(ByVal Section As String, ByVal Element As String) As String
            Get
                ' A missing section gives Nothing, and the OrderedDictionary indexer also gives
                ' Nothing for a missing element.
                If Me.Section(Section) Is Nothing Then Return Nothing
                Return CStr(Me.Section(Section)(Element))
            End Get
            Set(ByVal Value As String)
                ' Adds the section when needed, then adds or replaces the element. An existing
                ' element keeps its position.
                If Me.Section(Section) Is Nothing Then mobjSections.Add(Section, New OrderedDictionary(StringComparer.Create(Globalization.CultureInfo.InvariantCulture, True)))
                Me.Section(Section)(Element) = Value
            End Set
        End Property

        Public Property Value(ByVal Section As String, ByVal Element As String, ByVal IsEncrypted As Boolean) As String
            Get
                ' Decrypts on each read, so memory and the file hold only the encrypted text.
                If IsEncrypted Then Return AlgorithmForText.Decrypt(Value(Section, Element))
                Return Value(Section, Element)
            End Get
            Set(ByVal Value As String)
                Me.Value(Section, Element) = If(IsEncrypted, AlgorithmForText.Encrypt(Value), Value)
            End Set
        End Property

        Public Property [Str](ByVal Section As String, ByVal Element As String) As String
            Get
                ' A missing element reads as "" here, unlike Value, which gives Nothing.
                Return Str(Section, Element, "")
            End Get
            Set(ByVal Value As String)
                Me.Value(Section, Element) = Value
            End Set
        End Property

        Public Property [Str](ByVal Section As String, ByVal Element As String, ByVal IsEncrypted As Boolean) As String
            Get
                Return Str(Section, Element, "", IsEncrypted)
            End Get
            Set(ByVal Value As String)
                Me.Value(Section, Element, IsEncrypted) = Value
            End Set
        End Property

        ''' <summary>
        ''' Dfault is returned when the element is not there; the setter ignores it.
        ''' </summary>
        Public Property [Str](ByVal Section As String, ByVal Element As String, ByVal Dfault As String) As String
            Get
                Return Str(Section, Element, Dfault, False)
            End Get
            Set(ByVal Value As String)
                Me.Value(Section, Element) = Value
            End Set
        End Property

        Public Property [Str](ByVal Section As String, ByVal Element As String, ByVal Dfault As String, ByVal IsEncrypted As Boolean) As String
            Get
                ' Checks that the element exists, so an element that is present but empty returns
                ' "" rather than Dfault.
                If Not ElementExists(Element, Section) Then Return Dfault
                Return Value(Section, Element, IsEncrypted)
            End Get
            Set(ByVal Value As String)
                Me.Value(Section, Element, IsEncrypted) = Value
            End Set
        End Property

        Public Property Int(ByVal Section As String, ByVal Element As String) As Integer
            Get
                Return Int(Section, Element, 0, False)
            End Get
            Set(ByVal Value As Integer)
                Me.Value(Section, Element) = Value.ToString
            End Set
        End Property

        Public Property Int(ByVal Section As String, ByVal Element As String, ByVal Dfault As Integer) As Integer
            Get
                Return Int(Section, Element, Dfault, False)
            End Get
            Set(ByVal Value As Integer)
                Me.Value(Section, Element) = Value.ToString
            End Set
        End Property

        Public Property Int(ByVal Section As String, ByVal Element As String, ByVal Dfault As Integer, ByVal IsEncrypted As Boolean) As Integer
            Get
                Dim lstrValue As String = Str(Section, Element, "", IsEncrypted)
                ' A missing or empty element gives Dfault. Otherwise CInt converts the text, so
                ' "12.6" becomes 13 and "abc" throws.
                If lstrValue = "" Then Return Dfault
                Return CInt(lstrValue)
            End Get
            Set(ByVal Value As Integer)
                Me.Value(Section, Element, IsEncrypted) = Value.ToString
            End Set
        End Property

        Public Property Bool(ByVal Section As String, ByVal Element As String) As Boolean
            Get
                Return Bool(Section, Element, False)
            End Get
            Set(ByVal Value As Boolean)
                ' Boolean.ToString writes "True" or "False", which CBool reads back.
                Me.Value(Section, Element) = Value.ToString
            End Set
        End Property

        Public Property Bool(ByVal Section As String, ByVal Element As String, ByVal Dfault As Boolean) As Boolean
            Get
                ' Reads the value unencrypted. CBool accepts "True", "False" and numbers, where
                ' "0" is False and any other number True, and throws for any other text.
                Dim lstrValue As String = Str(Section, Element)
                If lstrValue = "" Then Return Dfault
                Return CBool(lstrValue)
            End Get
            Set(ByVal Value As Boolean)
                Me.Value(Section, Element) = Value.ToString
            End Set
        End Property

        Public Function GetValueT(Of T)(ByVal Section As String, ByVal Element As String, ByVal IsEncrypted As Boolean) As T
            Dim lstrValue As String = Str(Section, Element, "", IsEncrypted)
            ' Missing or empty text returns Nothing, which is the default of T: 0 for Integer,
            ' Nothing for String.
            If lstrValue = "" Then Return Nothing
            ' ChangeType parses with the current culture, and Convert.ToString in SetValueT
            ' formats with it. A value written under one culture is therefore read back under
            ' whatever culture is in force then.
            Return CType(Convert.ChangeType(lstrValue, GetType(T)), T)
        End Function

        Public Sub SetValueT(Of T)(ByVal Section As String, ByVal Element As String, ByVal Value As T, ByVal IsEncrypted As Boolean)
            Me.Value(Section, Element, IsEncrypted) = Convert.ToString(Value)
        End Sub

        ''' <summary>
        ''' Reads the element from the file as it stands on disk, and writes it there at once.
        ''' </summary>
        Public Property StrFile(ByVal Section As String, ByVal Element As String) As String
            Get
                ' A separate instance reads the disk, so the getter neither sees nor changes this
                ' object's memory. A missing file throws FileNotFoundException from the default
                ' Open mode.
                Dim lobjFile As New InitZFile(mstrFileOrPathFileName, False)
                lobjFile.Open()
                Return lobjFile.Str(Section, Element)
            End Get
            Set(ByVal Value As String)
                Dim lobjFile As New InitZFile(mstrFileOrPathFileName, False)
                ' Creates the file if it is missing. The disk gets its own current content plus
                ' this one element, not this object's other unsaved changes.
                lobjFile.Open(FileOpenMode.OpenOrCreate)
                lobjFile.Str(Section, Element) = Value
                lobjFile.WriteToDisk()
                ' Mirrors the written value in memory, so the Str properties agree with the disk
                ' for this element.
                Str(Section, Element) = Value
            End Set
        End Property

#End Region

#Region "Sections and elements"

        Private ReadOnly Property Section(ByVal Name As String) As OrderedDictionary
            Get
                ' The indexer returns Nothing for a missing name, and every caller tests for that.
                Return CType(mobjSections(Name), OrderedDictionary)
            End Get
        End Property

        Public ReadOnly Property SectionList() As String()
            Get
                ' With no sections the bound is -1, which declares an empty array.
                Dim larrNames(mobjSections.Count - 1) As String
                mobjSections.Keys.CopyTo(larrNames, 0)
                Return larrNames
            End Get
        End Property

        ''' <summary>
        ''' The element names of the section, empty when the section is not there.
        ''' </summary>
        Public ReadOnly Property ElementList(ByVal Section As String) As String()
            Get
                If Me.Section(Section) Is Nothing Then Return New String() {}
                Dim larrNames(Me.Section(Section).Count - 1) As String
                Me.Section(Section).Keys.CopyTo(larrNames, 0)
                Return larrNames
            End Get
        End Property

        ''' <summary>
        ''' The section's lines as Element=Value (the form its callers split), empty when the section
        ''' is not there.
        ''' </summary>
        Public Function SectionArray(ByVal Section As String, ByVal Sort As Boolean) As String()
            Dim lcolLines As StringCollection = SectionCollection(Section)
            ' When there is no section the bound is 0 - 1 = -1, giving an empty array. Sort then
            ' orders whole "Element=Value" lines with the default string comparison.
            Dim larrLines(If(lcolLines Is Nothing, 0, lcolLines.Count) - 1) As String
            If lcolLines IsNot Nothing Then lcolLines.CopyTo(larrLines, 0)
            If Sort Then Array.Sort(larrLines)
            Return larrLines
        End Function

        ''' <summary>
        ''' The section's lines as Element=Value, or Nothing when the section is not there.
        ''' </summary>
        Public Function SectionCollection(ByVal Section As String) As StringCollection
            If Me.Section(Section) Is Nothing Then Return Nothing
            Dim lcolLines As New StringCollection
            For Each lobjElement As DictionaryEntry In Me.Section(Section)
                ' Lines take the same form WriteToDisk writes to the file.
                lcolLines.Add(CStr(lobjElement.Key) & "=" & CStr(lobjElement.Value))
            Next
            Return lcolLines
        End Function

        ''' <summary>
        ''' The section's elements keyed by name, each holding its value.
        ''' </summary>
        Public Function SectionCortex(ByVal Section As String, ByVal SortType As Cortex.SortType) As Cortex
            Dim lobjCortex As New Cortex(SortType)
            For Each lstrElement As String In ElementList(Section)
                ' Values are added as stored, without decryption.
                lobjCortex.Add(lstrElement, Value(Section, lstrElement))
            Next
            Return lobjCortex
        End Function

        Public Function ElementExists(ByVal Element As String, ByVal Section As String) As Boolean
            ' Takes the element before the section, the reverse of the order the other members
            ' use.
            Return Me.Section(Section) IsNot Nothing AndAlso Me.Section(Section).Contains(Element)
        End Function

        Public Sub Add(ByVal Section As String, ByVal Element As String, ByVal Value As String)
            ' Behaves as the Value setter, so an existing element is replaced rather than
            ' duplicated.
            Me.Value(Section, Element) = Value
        End Sub

        Public Sub Delete(ByVal Section As String)
            ' Changes memory only, so WriteToDisk is needed to persist the removal. A missing
            ' section is ignored.
            mobjSections.Remove(Section)
        End Sub

        Public Sub Delete(ByVal Section As String, ByVal Element As String)
            ' Changes memory only. A missing section or element leaves everything unchanged.
            If Me.Section(Section) IsNot Nothing Then Me.Section(Section).Remove(Element)
        End Sub

#End Region

    End Class

End Namespace
