''' <summary>
''' Describes a stored procedure call as a name plus one ordered set of parameters, which can be
''' seen through several engine-specific interfaces at once. StoredProcedure keeps a single
''' SprocParams instance behind every Parameters and NextParameter member. Parameters added through
''' one interface are therefore visible through all of them, and they share one read cursor.
''' SprocParams stores each parameter as an engine-specific SprocParam subclass in a Cortex sorted
''' ascending by key: SQL Server parameters are keyed by name and the other engines' parameters by
''' position. SprocOutputs holds values read back after a call, and PrintMessageWrapper passes
''' PrintMessage objects on to subscribers of its Received event.
''' </summary>
<Serializable()> Public Class StoredProcedure : Implements SQLServerStoredProcedure, OracleStoredProcedure, DB2StoredProcedure, MySQLStoredProcedure, AccessStoredProcedure, FoxproStoredProcedure, ISqlServerStoredProcedure
    Private mstrName As String
    ''' <summary>
    ''' Every interface's Parameters property reads and replaces this one field, so a replacement
    ''' made through any interface applies to all of them.
    ''' </summary>
    Private mobjSprocParams As New SprocParams

    Public Sub New(ByVal Name As String)
        mstrName = Name
    End Sub

    Public ReadOnly Property Name() As String Implements ISqlServerStoredProcedure.Name, SQLServerStoredProcedure.Name, OracleStoredProcedure.Name, DB2StoredProcedure.Name, MySQLStoredProcedure.Name, AccessStoredProcedure.Name, FoxproStoredProcedure.Name
        Get
            Return mstrName
        End Get
    End Property

#Region "Implementation of interface [SQLServerStoredProcedure]"

    Property SQLServerStoredProcedure_Parameters() As SQLServerParams Implements SQLServerStoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As SQLServerParams)
            ' The assigned object must be a SprocParams or Nothing, because it is narrowed into
            ' this field; any other implementation of the interface fails that conversion at run
            ' time.
            mobjSprocParams = Value
        End Set
    End Property

    Property OracleStoredProcedure_Parameters() As OracleParams Implements OracleStoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As OracleParams)
            mobjSprocParams = Value
        End Set
    End Property

    Property DB2StoredProcedure_Parameters() As DB2Params Implements DB2StoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As DB2Params)
            mobjSprocParams = Value
        End Set
    End Property

    Property MySQLStoredProcedure_Parameters() As MySQLParams Implements MySQLStoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As MySQLParams)
            mobjSprocParams = Value
        End Set
    End Property

    Property FoxproStoredProcedure_Parameters() As FoxProParams Implements FoxproStoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As FoxProParams)
            mobjSprocParams = Value
        End Set
    End Property

    Property AccessStoredProcedure_Parameters() As AccessParams Implements AccessStoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As AccessParams)
            mobjSprocParams = Value
        End Set
    End Property

    ReadOnly Property SQLServerStoredProcedure_NextParameter() As SQLServer_SprocParam Implements SQLServerStoredProcedure.NextParameter
        Get
            ' Each read advances the shared cursor, so reading NextParameter through two different
            ' interfaces skips parameters. Check EOC on Parameters before each read, and call
            ' GoTop to start over.
            Dim n As ValreRa.NetzFrame.Data.Memory.Neuron = mobjSprocParams.NextItem
            Return n.Ob
        End Get
    End Property
    ReadOnly Property OracleStoredProcedure_NextParameter() As ORACLE_SprocParam Implements OracleStoredProcedure.NextParameter
        Get
            Dim n As ValreRa.NetzFrame.Data.Memory.Neuron = mobjSprocParams.NextItem
            Return n.Ob
        End Get
    End Property
    ReadOnly Property DB2StoredProcedure_NextParameter() As DB2_SprocParam Implements DB2StoredProcedure.NextParameter
        Get
            Dim n As ValreRa.NetzFrame.Data.Memory.Neuron = mobjSprocParams.NextItem
            Return n.Ob
        End Get
    End Property
    ReadOnly Property MySQLStoredProcedure_NextParameter() As MySQL_SprocParam Implements MySQLStoredProcedure.NextParameter
        Get
            Dim n As ValreRa.NetzFrame.Data.Memory.Neuron = mobjSprocParams.NextItem
            Return n.Ob
        End Get
    End Property
    ReadOnly Property AccessStoredProcedure_NextParameter() As Access_SprocParam Implements AccessStoredProcedure.NextParameter
        Get
            Dim n As ValreRa.NetzFrame.Data.Memory.Neuron = mobjSprocParams.NextItem
            Return n.Ob
        End Get
    End Property
    ReadOnly Property FoxproStoredProcedure_NextParameter() As FoxPro_SprocParam Implements FoxproStoredProcedure.NextParameter
        Get
            Dim n As ValreRa.NetzFrame.Data.Memory.Neuron = mobjSprocParams.NextItem
            Return n.Ob
        End Get
    End Property
#End Region

#Region "Implementation of interface [ISqlServerStoredProcedure]"

    Property ISqlServerStoredProcedure_Parameters() As ISqlServerParams Implements ISqlServerStoredProcedure.Parameters
        Get
            Return mobjSprocParams
        End Get
        Set(ByVal Value As ISqlServerParams)
            mobjSprocParams = Value
        End Set
    End Property

    ReadOnly Property ISqlServerStoredProcedure_NextParameter() As SqlServerSprocParam Implements ISqlServerStoredProcedure.NextParameter
        Get
            ' Uses the same shared cursor as the other NextParameter members, and returns the
            ' stored item as a SqlServerSprocParam.
            Return mobjSprocParams.NextItem.Ob
        End Get
    End Property

    ''' <summary>
    ''' Auto-implemented and read by no other member shown here; it holds whatever the caller
    ''' attaches.
    ''' </summary>
    Property Tag() As Object Implements ISqlServerStoredProcedure.Tag

    ''' <summary>
    ''' Writes the call with its parameter values to the debug output and, when asked, to
    ''' the file Name.sql in the temporary folder.
    ''' </summary>
    Sub Debug(ByVal writeToFile As Boolean) Implements ISqlServerStoredProcedure.Debug
        ' For a procedure GetUser with a SQL Server parameter @Id of value 5, the result is EXEC
        ' GetUser @Id='5'. Positional engines show their keys instead, such as 0000 and 0001.
        Dim lstrCall As String = "EXEC " & mstrName
        For Each lstrKey As String In mobjSprocParams.KeyList
            ' Every value is quoted as text whatever its parameter type, and a Nothing value shows
            ' as ''.
            lstrCall &= " " & lstrKey & "='" & CStr(mobjSprocParams(lstrKey).Value) & "'"
        Next
        System.Diagnostics.Debug.WriteLine(lstrCall)
        ' WriteAllText replaces any earlier file of the same name, so only the latest output for
        ' each procedure name is kept.
        If writeToFile Then System.IO.File.WriteAllText(System.IO.Path.Combine(System.IO.Path.GetTempPath, mstrName & ".sql"), lstrCall)
    End Sub
#End Region

End Class

''' <summary>
''' Fields common to every engine; each subclass adds only that engine's own type enumeration.
''' </summary>
<Serializable()> Public MustInherit Class SprocParam
    Public Name As String
    Public Value As Object
    Public Size As Integer
    Public Direction As System.Data.ParameterDirection
End Class

<Serializable()> Public Class SQLServer_SprocParam : Inherits SprocParam
    Public SqlDBType As SqlDbType
End Class

<Serializable()> Public Class ORACLE_SprocParam : Inherits SprocParam
    Public OracleType As System.Data.OracleClient.OracleType
End Class

<Serializable()> Public Class DB2_SprocParam : Inherits SprocParam
    Public DB2Type As IBM.Data.DB2.DB2Type
End Class

''' <summary>
''' The MySQL, FoxPro and Access parameters all carry an OleDbType rather than a type from a driver
''' of their own.
''' </summary>
<Serializable()> Public Class MySQL_SprocParam : Inherits SprocParam
    Public MySQLType As System.Data.OleDb.OleDbType
End Class

<Serializable()> Public Class FoxPro_SprocParam : Inherits SprocParam
    Public FoxProType As System.Data.OleDb.OleDbType
End Class

<Serializable()> Public Class Access_SprocParam : Inherits SprocParam
    Public AccessType As System.Data.OleDb.OleDbType
End Class

<Serializable()> Public Class SprocParams : Inherits ValreRa.NetzFrame.Data.Memory.Cortex
    Implements SQLServerParams, OracleParams, DB2Params, MySQLParams, FoxProParams, AccessParams, ISqlServerParams

    ''' <summary>
    ''' The parameters are walked in the order of their keys. The engines that bind parameters by
    ''' position key them by their position, written with four digits so that this order is the
    ''' order in which they were added.
    ''' </summary>
    Public Sub New()
        ' The base Cortex is created sorted ascending, and that gives GoTop and NextItem their key
        ' order.
        MyBase.New(SortType.Ascending)
    End Sub

#Region " Interface Implementation[ SQLServerParams, OracleParams, DB2Params, MySQLParams, FoxProParams, AccessParams ]"
    Private Sub GoTop1() Implements ISqlServerParams.GoTop, SQLServerParams.GoTop, OracleParams.GoTop, DB2Params.GoTop, MySQLParams.GoTop, FoxProParams.GoTop, AccessParams.GoTop
        MyBase.GoTop()
    End Sub
    Private ReadOnly Property EOC1() As Boolean Implements ISqlServerParams.Eoc, SQLServerParams.EOC, OracleParams.EOC, DB2Params.EOC, MySQLParams.EOC, FoxProParams.EOC, AccessParams.EOC
        Get
            Return MyBase.EOC
        End Get
    End Property

    ''' <summary>
    ''' SQL Server parameters are keyed by their own name, so they are walked in alphabetical order
    ''' of name rather than in the order they were added. Value lookups by name therefore work for
    ''' them.
    ''' </summary>
    Private Sub Add(ByVal Name As String, ByVal Value As Object, ByVal SqlDBType As System.Data.SqlDbType, ByVal Size As Integer, ByVal ParameterDirection As System.Data.ParameterDirection) Implements SQLServerParams.Add, ISqlServerParams.Add
        Dim o As New SqlServerSprocParam
        o.Name = Name
        o.Value = Value
        o.SqlDBType = SqlDBType
        o.Size = Size
        o.Direction = ParameterDirection
        MyBase.Add(Name, o)
    End Sub
    Private Sub ADD(ByVal Name As String, ByVal Value As Object, ByVal OracleType As System.Data.OracleClient.OracleType, ByVal Size As Integer, ByVal ParameterDirection As System.Data.ParameterDirection) Implements OracleParams.Add
        Dim o As New ORACLE_SprocParam
        o.Name = Name
        o.Value = Value
        o.OracleType = OracleType
        o.Size = Size
        o.Direction = ParameterDirection
        ' Count is read before the add: with two parameters already held, the new one gets the key
        ' "0002" and sorts after "0000" and "0001". A lookup through Value must use this key, not
        ' the parameter name.
        MyBase.Add(Count.ToString("D4"), o)
    End Sub
    Private Sub ADD(ByVal Name As String, ByVal Value As Object, ByVal DB2Type As IBM.Data.DB2.DB2Type, ByVal Size As Integer, ByVal ParameterDirection As System.Data.ParameterDirection) Implements DB2Params.Add
        Dim o As New DB2_SprocParam
        o.Name = Name
        o.Value = Value
        o.DB2Type = DB2Type
        o.Size = Size
        o.Direction = ParameterDirection
        MyBase.Add(Count.ToString("D4"), o)
    End Sub
    Private Sub AddMySQL(ByVal Name As String, ByVal Value As Object, ByVal MySQLType As System.Data.OleDb.OleDbType, ByVal Size As Integer, ByVal ParameterDirection As System.Data.ParameterDirection) Implements MySQLParams.Add
        Dim o As New MySQL_SprocParam
        o.Name = Name
        o.Value = Value
        o.MySQLType = MySQLType
        o.Size = Size
        o.Direction = ParameterDirection
        MyBase.Add(Count.ToString("D4"), o)
    End Sub
    Private Sub AddFoxPro(ByVal Name As String, ByVal Value As Object, ByVal FoxProType As System.Data.OleDb.OleDbType, ByVal Size As Integer, ByVal ParameterDirection As System.Data.ParameterDirection) Implements FoxProParams.Add
        Dim o As New FoxPro_SprocParam
        o.Name = Name
        o.Value = Value
        o.FoxProType = FoxProType
        o.Size = Size
        o.Direction = ParameterDirection
        MyBase.Add(Count.ToString("D4"), o)
    End Sub
    Private Sub AddAccess(ByVal Name As String, ByVal Value As Object, ByVal AccessType As System.Data.OleDb.OleDbType, ByVal Size As Integer, ByVal ParameterDirection As System.Data.ParameterDirection) Implements AccessParams.Add
        Dim o As New Access_SprocParam
        o.Name = Name
        o.Value = Value
        o.AccessType = AccessType
        o.Size = Size
        o.Direction = ParameterDirection
        MyBase.Add(Count.ToString("D4"), o)
    End Sub

    ''' <summary>
    ''' Returns the stored item cast to the engine's parameter type. The argument is the stored key:
    ''' the name for SQL Server, and the four-digit position for the other engines.
    ''' </summary>
    Private ReadOnly Property SQLServerValue(ByVal ParameterName As String) As SQLServer_SprocParam Implements SQLServerParams.Value
        Get
            Return MyBase.Value(ParameterName, True)
        End Get
    End Property
    Private ReadOnly Property OracleValue(ByVal ParameterName As String) As ORACLE_SprocParam Implements OracleParams.Value
        Get
            Return MyBase.Value(ParameterName, True)
        End Get
    End Property
    Private ReadOnly Property DB2Value(ByVal ParameterName As String) As DB2_SprocParam Implements DB2Params.Value
        Get
            Return MyBase.Value(ParameterName, True)
        End Get
    End Property
    Private ReadOnly Property MySQLValue(ByVal ParameterName As String) As MySQL_SprocParam Implements MySQLParams.Value
        Get
            Return MyBase.Value(ParameterName, True)
        End Get
    End Property
    Private ReadOnly Property FoxProValue(ByVal ParameterName As String) As FoxPro_SprocParam Implements FoxProParams.Value
        Get
            Return MyBase.Value(ParameterName, True)
        End Get
    End Property
    Private ReadOnly Property AccessValue(ByVal ParameterName As String) As Access_SprocParam Implements AccessParams.Value
        Get
            Return MyBase.Value(ParameterName, True)
        End Get
    End Property
    Private ReadOnly Property ISqlServerValue(ByVal Key As String) As SqlServerSprocParam Implements ISqlServerParams.Value
        Get
            ' When the key is missing, control falls through and the property returns Nothing
            ' without calling the base lookup.
            If MyBase.KeyExists(Key) Then Return MyBase.Value(Key, False)
        End Get
    End Property
    Private ReadOnly Property Count1() As Integer Implements ISqlServerParams.Count
        Get
            Return MyBase.Count
        End Get
    End Property
    Private ReadOnly Property KeyList1() As IEnumerable(Of String) Implements ISqlServerParams.KeyList
        Get
            Return MyBase.KeyList
        End Get
    End Property
    Private ReadOnly Property KeyListOrdered() As String() Implements ISqlServerParams.KeyListOrdered
        Get
            Dim larrKeys As String() = MyBase.KeyList
            ' Sorts the array that KeyList returned in place, using culture-sensitive string
            ' comparison.
            Array.Sort(larrKeys)
            Return larrKeys
        End Get
    End Property
    ''' <summary>
    ''' Adds the parameters of the given set that this set does not hold yet.
    ''' </summary>
    Private Sub Merge(ByRef Params As ISqlServerParams) Implements ISqlServerParams.Merge
        For Each lstrKey As String In Params.KeyList
            ' A key already present keeps its own parameter and the incoming one is ignored, so on
            ' a conflict the receiving set wins.
            If Not MyBase.KeyExists(lstrKey) Then MyBase.Add(lstrKey, Params(lstrKey))
        Next
    End Sub
    Private Shadows Sub Clear() Implements ISqlServerParams.Clear, OracleParams.Clear, DB2Params.Clear, MySQLParams.Clear, FoxProParams.Clear, AccessParams.Clear, SQLServerParams.Clear
        MyBase.Clear()
    End Sub
#End Region

End Class

<Serializable()> Public Class SprocOutputs : Inherits ValreRa.NetzFrame.Data.Memory.Cortex
    Default Public Overloads ReadOnly Property Value(ByVal ParameterName As String) As Object
        Get
            Dim o = MyBase.Value(ParameterName, False)
            ' A missing name or a Nothing value becomes -1, so callers cannot tell a stored -1
            ' from an absent output.
            Return IIf(Not o Is Nothing, o, -1)
        End Get
    End Property
End Class

''' <summary>
''' Inheriting MarshalByRefObject lets callers use the object by reference across application domain
''' boundaries instead of receiving a copy.
''' </summary>
<Serializable()> Public Class PrintMessageWrapper : Inherits System.MarshalByRefObject

    Public Event Received(ByVal This As PrintMessage)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub Send(ByVal This As PrintMessage)
        ' Handlers run synchronously on the caller's thread; when no handler is attached, nothing
        ' happens.
        RaiseEvent Received(This)
    End Sub
End Class
