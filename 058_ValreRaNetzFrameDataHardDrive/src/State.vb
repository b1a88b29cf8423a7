Imports System.ComponentModel
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Data.HardDrive

    ''' <summary>
    ''' Wraps one settings file and tracks whether any value was changed through this object since
    ''' the last write or reset.
    ''' </summary>
    <Serializable()> Public Class State
        Implements Extended

#Region "Constructors"

        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New()
            Try
                ' The file name is appended straight to CallerAssemblyLocation, so the location
                ' must end in a path separator. For example, "App\" gives
                ' "App\ValreRa.NetzFrame.Data.HardDrive.State.ini".
                mobjIni = New InitZFile(CallerAssemblyLocation & "ValreRa.NetzFrame.Data.HardDrive.State.ini", False)
                mobjIni.Open(FileOpenMode.OpenOrCreateAndOpen)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Public Sub New(ByVal PathFileName As String, ByVal UsePathFileName As Boolean)
            MyBase.New()
            Try
                ' Passing False raises before any file is opened, so the ini field stays Nothing.
                If UsePathFileName = False Then Throw New Exception("UsePathFileName must be true.")
                mobjIni = New InitZFile(PathFileName, False)
                mobjIni.Open(FileOpenMode.OpenOrCreateAndOpen)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        Public Sub New(ByVal CallerAssemblyLocation As String, ByVal Index As String, ByVal UseIndex As Boolean)
            MyBase.New()
            Try
                If UseIndex = False Then Throw New Exception("UseIndex must be True.")
                ' The index goes between the base name and the suffix. For example, index "Editor"
                ' gives "ValreRa.NetzFrame.Data.HardDrive.State.Editor.ini". The index must
                ' therefore be valid in a file name.
                mobjIni = New InitZFile(CallerAssemblyLocation & "ValreRa.NetzFrame.Data.HardDrive.State." & Index & ".ini", False)
                mobjIni.Open(FileOpenMode.OpenOrCreateAndOpen)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

#Region "Variables"

        Private mobjIni As InitZFile
        Private mbooChanged As Boolean

#End Region

#Region "Properties"

        ''' <summary>
        ''' Changing the path does not set Changed.
        ''' </summary>
        Public Overloads Property FileOrPathFileName(Optional ByVal GetWithoutSuffix As Boolean = False) As String
            Get
                Return mobjIni.FileOrPathFileName(GetWithoutSuffix)
            End Get
            Set(ByVal Value As String)
                mobjIni.FileOrPathFileName = Value
            End Set
        End Property

        Public Overloads ReadOnly Property FileName(Optional ByVal GetWithoutSuffix As Boolean = False) As String
            Get
                Return mobjIni.FileName(GetWithoutSuffix)
            End Get
        End Property

        ''' <summary>
        ''' Only the typed value setters of this class set this flag, and only when the write alters
        ''' the stored text: a form that stores its boxes again when it closes changes nothing. Add,
        ''' Delete and StrFile write through without touching it.
        ''' </summary>
        Public Property Changed() As Boolean
            Get
                Return mbooChanged
            End Get
            Set(ByVal Value As Boolean)
                mbooChanged = Value
            End Set
        End Property

#End Region

#Region "Methods"

#Region "Overloaded Methods"

        ''' ----------------------------------------------------------------------------------------------------
        '''	<summary>
        ''' Gets Or sets an integer value from the specified section And Element.
        '''	</summary>
        Public Overloads Property Int(ByVal Section As String, ByVal Element As String) As Integer
            Get
                Return mobjIni.Int(Section, Element)
            End Get
            Set(ByVal Value As Integer)
                Write(Section, Element, Sub() mobjIni.Int(Section, Element) = Value)
            End Set
        End Property

        ''' ----------------------------------------------------------------------------------------------------
        '''	<summary>
        ''' Gets Or sets a String value from the specified section And Element.
        '''	</summary>
        Public Overloads Property [Str](ByVal Section As String, ByVal Element As String) As String
            Get
                Return mobjIni.Str(Section, Element)
            End Get
            Set(ByVal Value As String)
                Write(Section, Element, Sub() mobjIni.Str(Section, Element) = Value)
            End Set
        End Property

        ''' ----------------------------------------------------------------------------------------------------
        '''	<summary>
        ''' Gets Or sets a String value from the specified section And Element.
        '''	</summary>
        Public Overloads Property [Str](ByVal Section As String, ByVal Element As String, ByVal IsEncrypted As Boolean) As String
            Get
                Return mobjIni.Str(Section, Element, IsEncrypted)
            End Get
            Set(ByVal Value As String)
                Write(Section, Element, Sub() mobjIni.Str(Section, Element, IsEncrypted) = Value)
                ' Encryption and decryption are left to the ini object. This class only passes
                ' IsEncrypted through.
            End Set
        End Property

        ''' ----------------------------------------------------------------------------------------------------
        '''	<summary>
        ''' Gets Or sets a String value from the specified section And Element.
        '''	</summary>
        Public Overloads Property [Str](ByVal Section As String, ByVal Element As String, ByVal Dfault As String, ByVal IsEncrypted As Boolean) As String
            Get
                Return mobjIni.Str(Section, Element, Dfault, IsEncrypted)
            End Get
            Set(ByVal Value As String)
                ' The default is passed to the setter as well, so the same overload must be used
                ' for reading and writing.
                Write(Section, Element, Sub() mobjIni.Str(Section, Element, Dfault, IsEncrypted) = Value)
            End Set
        End Property

        ''' ----------------------------------------------------------------------------------------------------
        '''	<summary>
        ''' Gets Or sets a boolean value from the specified section And Element.
        '''	</summary>
        Public Overloads Property [Bool](ByVal Section As String, ByVal Element As String) As Boolean
            Get
                Return mobjIni.Bool(Section, Element)
            End Get
            Set(ByVal Value As Boolean)
                Write(Section, Element, Sub() mobjIni.Bool(Section, Element) = Value)
            End Set
        End Property

        Public Overloads Property Int(ByVal Section As String, ByVal Element As String, ByVal Dfault As Integer) As Integer
            Get
                Return mobjIni.Int(Section, Element, Dfault)
            End Get
            Set(ByVal Value As Integer)
                Write(Section, Element, Sub() mobjIni.Int(Section, Element, Dfault) = Value)
            End Set
        End Property

        Public Overloads Property [Str](ByVal Section As String, ByVal Element As String, ByVal Dfault As String) As String

            Get
                Return mobjIni.Str(Section, Element, Dfault)
            End Get
            Set(ByVal Value As String)
                Write(Section, Element, Sub() mobjIni.Str(Section, Element, Dfault) = Value)
            End Set

        End Property

        Public Overloads Property [Bool](ByVal Section As String, ByVal Element As String, ByVal Dfault As Boolean) As Boolean

            Get
                Return mobjIni.Bool(Section, Element, Dfault)
            End Get
            Set(ByVal Value As Boolean)
                Write(Section, Element, Sub() mobjIni.Bool(Section, Element, Dfault) = Value)
            End Set

        End Property

        ''' <summary>
        ''' Runs a typed setter's write and sets Changed when it altered the element's stored text.
        ''' </summary>
        Private Sub Write(ByVal Section As String, ByVal Element As String, ByVal Writer As Action)
            Dim strStored As String = mobjIni.Value(Section, Element)
            Writer()
            ' The flag is set only after the ini write returns. The setters have no Try, so a
            ' failing write reaches the caller and leaves the flag as it was.
            If Not String.Equals(strStored, mobjIni.Value(Section, Element)) Then mbooChanged = True
        End Sub

#End Region

#Region "Implementation of Extended"

#Region "Extended Methods:"

        ''' <summary>
        ''' Only clears the flag. Values already set in memory stay and will still be written by a
        ''' later WriteToDisk.
        ''' </summary>
        Public Sub Reset() Implements Extended.Reset
            mbooChanged = False
        End Sub

        ''' --------------------------------------------------------------------
        ''' <summary>
        ''' Writes State To the location specified by the PathFileName of the ini object.
        ''' </summary>
        ''' <remarks></remarks>
        ''' --------------------------------------------------------------------
        Public Sub WriteToDisk() Implements Extended.WriteToDisk
            Try
                mobjIni.WriteToDisk()
                ' The flag is cleared only after the write returns, so a failed write leaves the
                ' changes flagged as unsaved.
                mbooChanged = False
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

        ''' --------------------------------------------------------------------
        ''' <summary>
        ''' Writes State To Location.
        ''' </summary>
        ''' <remarks></remarks>
        ''' --------------------------------------------------------------------
        Public Sub WriteToDisk(ByVal Location As String) Implements Extended.WriteToDisk
            Try
                mobjIni.WriteToDisk(Location)
                ' The flag is cleared here as well, even though this write goes to Location
                ' instead of the file's own path.
                mbooChanged = False
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Sub

#End Region

#Region "Extended Properties:"

        ''' --------------------------------------------------------------------
        ''' <summary>
        ''' Gets or sets the specified section And Element Of This Ini
        ''' As String value directly from the file.
        ''' </summary>
        ''' <remarks></remarks>
        ''' --------------------------------------------------------------------
        Public Property StrFile(ByVal Section As String, ByVal Element As String) As String Implements Extended.StrFile
            Get
                Return mobjIni.StrFile(Section, Element)
            End Get
            Set(ByVal Value As String)
                ' Writes through without setting Changed.
                mobjIni.StrFile(Section, Element) = Value
            End Set
        End Property

#End Region

#End Region

#Region "Required Methods:"

        Default Public ReadOnly Property ElementList(ByVal Section As String) As String() Implements Extended.ElementList
            Get
                Return mobjIni.ElementList(Section)
            End Get
        End Property

        ''' --------------------------------------------------------------------
        ''' <summary>
        ''' Gets an array of the Sections Of the ini file.
        ''' </summary>
        ''' <remarks></remarks>
        ''' --------------------------------------------------------------------
        Public ReadOnly Property SectionList() As String() Implements Extended.SectionList
            Get
                Return mobjIni.SectionList
            End Get
        End Property

        ''' <summary>
        ''' None of these pass-through members change the Changed flag.
        ''' </summary>
        Public Sub Delete(ByVal Section As String) Implements Extended.Delete
            mobjIni.Delete(Section)
        End Sub

        Public Sub Delete(ByVal Section As String, ByVal Element As String) Implements Extended.Delete
            mobjIni.Delete(Section, Element)
        End Sub

        Public Function SectionCortex(ByVal Section As String, ByVal SortType As Cortex.SortType) As Cortex Implements Extended.SectionCortex
            Return mobjIni.SectionCortex(Section, SortType)
        End Function

        Public Function SectionArray(ByVal Section As String, ByVal Sort As Boolean) As String() Implements Extended.SectionArray
            Return mobjIni.SectionArray(Section, Sort)
        End Function

        Public Sub Add(ByVal Section As String, ByVal Element As String, ByVal Value As String) Implements Extended.Add
            mobjIni.Add(Section, Element, Value)
        End Sub

#End Region

#End Region

#Region "ErrorHandling"

        Protected Sub RaiseException(ByVal ex As Exception)
            Try
                ' Any exception is handed to the shared handler. Only an exception thrown by the
                ' handler itself is caught, and it is logged rather than rethrown.
                Xception.Handler(ex)
            Catch eventLogEx As Exception
                ' The event log source must already exist or be creatable by the process.
                ' Otherwise WriteEntry throws, and that exception leaves this method.
                EventLog.WriteEntry(
                    "ValreRa.NetzFrame.Data.HardDrive.State",
                    eventLogEx.Message)
            End Try
        End Sub

#End Region

    End Class

End Namespace
