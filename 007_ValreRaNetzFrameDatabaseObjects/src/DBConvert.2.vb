Option Explicit On
Option Strict On

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports ValreRa.NetzFrame.Syztem

''' <summary>
''' This class copies reader results into in-memory tables and maps type names and indexes to
''' provider parameter types. It holds no state: the reader conversions are instance methods,
''' and the mappings are Shared. Every failure goes through RaiseException.
''' </summary>
<Serializable()> Public Class DBConvert
    Inherits ObjectZ

    Public Sub New()
    End Sub 'New

#Region " Public Methods "

#Region " ReaderToDataTable & ReaderToDataSet "

    ''' <summary>
    ''' Convert SQLDataReader to DataTable.
    ''' </summary>
    ''' <param name="Reader">The SQLDataReader to be convert.</param>
    Public Function ReaderToDataTable(ByRef Reader As SqlDataReader) As DataTable
        Try
            ' Get the schema table to get the rows and columns.
            Dim SchemaTable As DataTable = Reader.GetSchemaTable()
            ' DataTable To hold the Reader.
            Dim DT As New DataTable()
            ' ArrayList Holds the columns names.
            Dim ColNamesLst As New ArrayList()

            ' Number of rows in the schema .i.e : Number of columns in doing this.
            Dim RowsCount As Integer = SchemaTable.Rows.Count

            Dim i As Integer
            ' This makes one DataColumn per schema row, in result order. Values are later
            ' copied by position. A repeated name is cleared so that the table gives that
            ' column a default name, as it does for an unnamed column.
            For i = 0 To RowsCount - 1
                ' Each column takes the reader's type, so numeric and date values keep theirs.
                Dim NewCol As New DataColumn()

                ' fill NewCol with info about the new column.
                NewCol.ColumnName = SchemaTable.Rows(i)("ColumnName").ToString()
                NewCol.DataType = CType(SchemaTable.Rows(i)("DataType"), Type)
                ' IsUnique, AllowDBNull and IsReadOnly become rules on the table. A repeated
                ' value in a unique column raises ConstraintException at Rows.Add, and a
                ' DBNull in a non-nullable column raises NoNullAllowedException there. A
                ' DBNull schema entry becomes an empty string, which Convert.ToBoolean rejects
                ' with FormatException.
                NewCol.Unique = Convert.ToBoolean(SchemaTable.Rows(i)("IsUnique").ToString())
                NewCol.AllowDBNull = Convert.ToBoolean(SchemaTable.Rows(i)("AllowDBNull").ToString())
                NewCol.ReadOnly = Convert.ToBoolean(SchemaTable.Rows(i)("IsReadOnly").ToString())

                ' Add column No. i name to the ArrayList.
                ColNamesLst.Add(NewCol.ColumnName)
                ' Add NewCol to the DataTable.
                If DT.Columns.Contains(NewCol.ColumnName) Then NewCol.ColumnName = ""
                DT.Columns.Add(NewCol)
            Next i
            Dim ColCount As Integer = ColNamesLst.Count

            Dim k As Integer
            ' This reads from the reader's current position to the end of the current result
            ' set and leaves the reader there, which lets ReaderToDataSet call NextResult
            ' next. Rows read before the call are not included. A result with no rows gives a
            ' table with columns and zero rows.
            While Reader.Read()
                ' Add empty row to the DataTable DT.
                Dim NewRow As DataRow
                ' Add an empty Row To the DataTable
                NewRow = DT.NewRow()
                ' Add the fields (of the current record) values.
                For k = 0 To ColCount - 1
                    ' Add field value.
                    NewRow(k) = Reader(k)
                Next k
                ' The values are assigned while the row is still detached, and the table's
                ' rules are checked when the row is added. A violation ends the whole call,
                ' and the partly filled table is not returned.
                DT.Rows.Add(NewRow)
            End While

            ' Return the value of the DataTable.
            Return DT
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Convert OracleDataReader to DataTable.
    ''' </summary>
    ''' <param name="Reader">The OracleDataReader to be convert.</param>
    Public Function ReaderToDataTable(ByRef Reader As OracleDataReader) As DataTable
        ' This takes the same steps as the SqlDataReader overload, and the same column,
        ' constraint and type rules apply.
        Try
            ' Get the schema table to get the rows and columns.
            Dim SchemaTable As DataTable = Reader.GetSchemaTable()
            ' DataTable To hold the Reader.
            Dim DT As New DataTable()
            ' ArrayList Holds the columns names.
            Dim ColNamesLst As New ArrayList()

            ' Number of rows in the schema .i.e : Number of columns in doing this.
            Dim RowsCount As Integer = SchemaTable.Rows.Count

            Dim i As Integer
            For i = 0 To RowsCount - 1
                Dim NewCol As New DataColumn()

                ' fill NewCol with info about the new column.
                NewCol.ColumnName = SchemaTable.Rows(i)("ColumnName").ToString()
                NewCol.DataType = CType(SchemaTable.Rows(i)("DataType"), Type)
                NewCol.Unique = Convert.ToBoolean(SchemaTable.Rows(i)("IsUnique").ToString())
                NewCol.AllowDBNull = Convert.ToBoolean(SchemaTable.Rows(i)("AllowDBNull").ToString())
                NewCol.ReadOnly = Convert.ToBoolean(SchemaTable.Rows(i)("IsReadOnly").ToString())

                ' Add column No. i name to the ArrayList.
                ColNamesLst.Add(NewCol.ColumnName)
                ' Add NewCol to the DataTable.
                If DT.Columns.Contains(NewCol.ColumnName) Then NewCol.ColumnName = ""
                DT.Columns.Add(NewCol)
            Next i
            Dim ColCount As Integer = ColNamesLst.Count

            Dim k As Integer
            While Reader.Read()
                ' Add empty row to the DataTable DT.
                Dim NewRow As DataRow
                ' Add an empty Row To the DataTable
                NewRow = DT.NewRow()
                ' Add the fields (of the current record) values.
                For k = 0 To ColCount - 1
                    ' Add field value.
                    NewRow(k) = Reader(k)
                Next k
                DT.Rows.Add(NewRow)
            End While

            ' Return the value of the DataTable.
            Return DT
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Convert and add the OracleDataReader to a DataSet.
    ''' </summary>
    ''' <param name="Reader">The OracleDataReader to be convert.</param>
    Public Function ReaderToDataSet(ByRef Reader As OracleDataReader) As DataSet
        Try
            ' This assigns the function's own return variable. If a later table fails and
            ' RaiseException returns, the caller gets this DataSet with the tables added so
            ' far, while the named overload returns Nothing.
            ReaderToDataSet = New DataSet()
            ' Do...Loop While runs the body before testing NextResult, so the first result set
            ' always becomes a table, even when it has no rows. The tables have no names, so
            ' the DataSet names them Table1, Table2 and so on in result order. If
            ' ReaderToDataTable returns Nothing, Tables.Add throws and the Catch handles it.
            Do
                ' Add the Reader to the DataSet.
                ReaderToDataSet.Tables.Add(ReaderToDataTable(Reader))
            Loop While Reader.NextResult()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Convert and add the OracleDataReader to a new DataSet.
    ''' </summary>
    ''' <param name="DataSetName">The DataSet name.</param>
    ''' <param name="Reader">The OracleDataReader to be convert.</param>
    Public Function ReaderToDataSet(ByVal DataSetName As String, ByRef Reader As OracleDataReader) As DataSet
        Try
            ' Make an instanse of the new DataSet.
            Dim DS As New DataSet(DataSetName)
            ' This is the same loop as the unnamed overload. DataSetName names only the
            ' DataSet, and the tables still get default names.
            Do
                ' Add the Reader to the DataSet.
                DS.Tables.Add(ReaderToDataTable(Reader))
            Loop While Reader.NextResult()
            ' Return the DataSet.
            Return DS
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

#End Region

#Region " TypeToDBType "
    ''' <summary>
    ''' Convert Type to DbType
    ''' </summary>
    ''' <param name="Type">Type to convert</param>
    Public Shared Function TypeToDBType(ByVal Type As Type) As DbType
        Try
            Dim TypeString As String
            ' The match is on the lowercased full type name, so only these exact CLR types
            ' map. Nullable types, Byte, Decimal and all others reach the exception. A Nothing
            ' Type fails at ToString and goes through the same handler.
            TypeString = Type.ToString().ToLower()

            Select Case TypeString
                Case "system.string"
                    ' Strings map to the non-Unicode AnsiString, not to DbType.String.
                    Return DbType.AnsiString
                Case "system.int16"
                    Return DbType.Int16
                Case "system.int32"
                    Return DbType.Int32
                Case "system.int64"
                    Return DbType.Int64
                Case Else
                    Throw New Exception("Type.ToString.ToLower case error.")
            End Select

        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

#End Region

#Region " ...... SQLDBType....... "

    ''' <summary>
    ''' Convert Type to SqlDbType
    ''' </summary>
    ''' <param name="Type">Type to convert</param>
    Public Shared Function TypeToSQLDBType(ByVal Type As Type) As SqlDbType
        Try
            Dim TypeString As String
            ' This uses the same lowercase full-name matching as TypeToDBType.
            TypeString = Type.ToString().ToLower()

            Select Case TypeString
                Case "system.string"
                    Return SqlDbType.VarChar
                Case "system.int16"
                    ' Int16 maps to Int, not SmallInt, so the parameter is declared wider than
                    ' the value.
                    Return SqlDbType.Int
                Case "system.int32"
                    Return SqlDbType.Int
                Case "system.int64"
                    Return SqlDbType.BigInt
                Case "system.char"
                    Return SqlDbType.Char
                Case Else
                    Throw New Exception("Type.ToString.ToLower case error.")
            End Select

        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function
    ''' <summary>
    ''' Convert DBKIND string to SqlDbType
    ''' </summary>
    Public Shared Function StringToSqlDbType(ByVal DescriptionOfSQLDbType As String) As SqlDbType
        Try
            ' Matching is exact and case-sensitive against SqlDbType member names. For
            ' example, "NVarChar" matches, but "nvarchar" throws. Only the members listed here
            ' are accepted.
            Select Case DescriptionOfSQLDbType
                Case SqlDbType.BigInt.ToString() : Return SqlDbType.BigInt
                Case SqlDbType.Binary.ToString() : Return SqlDbType.Binary
                Case SqlDbType.Bit.ToString() : Return SqlDbType.Bit
                Case SqlDbType.Char.ToString() : Return SqlDbType.Char
                Case SqlDbType.DateTime.ToString() : Return SqlDbType.DateTime
                Case SqlDbType.Decimal.ToString() : Return SqlDbType.Decimal
                Case SqlDbType.Float.ToString() : Return SqlDbType.Float
                Case SqlDbType.Int.ToString() : Return SqlDbType.Int
                Case SqlDbType.Image.ToString() : Return SqlDbType.Image
                Case SqlDbType.Money.ToString() : Return SqlDbType.Money
                Case SqlDbType.NChar.ToString() : Return SqlDbType.NChar
                Case SqlDbType.NText.ToString() : Return SqlDbType.NText
                Case SqlDbType.NVarChar.ToString() : Return SqlDbType.NVarChar
                Case SqlDbType.Real.ToString() : Return SqlDbType.Real
                Case SqlDbType.SmallDateTime.ToString() : Return SqlDbType.SmallDateTime
                Case SqlDbType.SmallInt.ToString() : Return SqlDbType.SmallInt
                Case SqlDbType.SmallMoney.ToString() : Return SqlDbType.SmallMoney
                Case SqlDbType.Text.ToString() : Return SqlDbType.Text
                Case SqlDbType.Timestamp.ToString() : Return SqlDbType.Timestamp
                Case SqlDbType.TinyInt.ToString() : Return SqlDbType.TinyInt
                Case SqlDbType.UniqueIdentifier.ToString() : Return SqlDbType.UniqueIdentifier
                Case SqlDbType.VarBinary.ToString() : Return SqlDbType.VarBinary
                Case SqlDbType.VarChar.ToString() : Return SqlDbType.VarChar
                Case SqlDbType.Variant.ToString() : Return SqlDbType.Variant
                Case Else
                    Throw New Exception("DescriptionOfSQLDbType case error.")
            End Select
        Catch Err As Exception
            RaiseException(Err)
        End Try
    End Function
    ''' <summary>
    ''' Convert EnumIndex to SQLDbType
    ''' </summary>
    ''' <param name="EnumIndex">EnumIndex parameter</param>
    ''' <returns>SQLDbType</returns>
    Public Shared Function EnumIndexToSqlDbType(ByVal EnumIndex As Short) As SqlDbType
        Try
            ' The index is a position in this table, not SqlDbType's numeric value, so this
            ' cannot be replaced by a cast. Reordering the cases changes what every stored
            ' index means. Negative values and values above 23 throw.
            Select Case EnumIndex
                Case 0
                    Return SqlDbType.BigInt
                Case 1
                    Return SqlDbType.Binary
                Case 2
                    Return SqlDbType.Bit
                Case 3
                    Return SqlDbType.Char
                Case 4
                    Return SqlDbType.DateTime
                Case 5
                    Return SqlDbType.Decimal
                Case 6
                    Return SqlDbType.Float
                Case 7
                    Return SqlDbType.Int
                Case 8
                    Return SqlDbType.Image
                Case 9
                    Return SqlDbType.Money
                Case 10
                    Return SqlDbType.NChar
                Case 11
                    Return SqlDbType.NText
                Case 12
                    Return SqlDbType.NVarChar
                Case 13
                    Return SqlDbType.Real
                Case 14
                    Return SqlDbType.SmallDateTime
                Case 15
                    Return SqlDbType.SmallInt
                Case 16
                    Return SqlDbType.SmallMoney
                Case 17
                    Return SqlDbType.Text
                Case 18
                    Return SqlDbType.Timestamp
                Case 19
                    Return SqlDbType.TinyInt
                Case 20
                    Return SqlDbType.UniqueIdentifier
                Case 21
                    Return SqlDbType.VarBinary
                Case 22
                    Return SqlDbType.VarChar
                Case 23
                    Return SqlDbType.Variant
                Case Else
                    Throw New Exception("EnumIndex case error.")
            End Select

        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

#End Region

#Region " ...... ParameterDirection....... "
    ''' <summary>
    ''' Convert DBKIND string to ParameterDirection
    ''' </summary>
    ''' <param name="ParamDirection">A String that contain the llowing values "Input,InputOutput,Output,ReturnValue"</param>
    ''' <returns>A the appropriate value of the ParameterDirection enumeration</returns>
    ''' <remarks>Able to convert XLST DBTYPE parameter to ParameterDirection enumeration.</remarks>
    Public Shared Function StringToParameterDirection(ByVal ParamDirection As String) As ParameterDirection
        Try
            ' These are exact, case-sensitive names. Nothing compares equal to an empty string
            ' in a Visual Basic string Select Case, so it falls to the exception like any
            ' other unknown text.
            Select Case ParamDirection
                Case ParameterDirection.Input.ToString()
                    Return ParameterDirection.Input
                Case ParameterDirection.InputOutput.ToString()
                    Return ParameterDirection.InputOutput
                Case ParameterDirection.Output.ToString()
                    Return ParameterDirection.Output
                Case ParameterDirection.ReturnValue.ToString()
                    Return ParameterDirection.ReturnValue
                Case Else
                    Throw New Exception("ParamDirection case error.")
            End Select
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

#End Region

#Region " ...... OraclDBType....... "
    ''' <summary>
    ''' Convert DBKIND string to OraclDBType
    ''' </summary>
    ''' <returns>OracleType Values</returns>
    Public Shared Function StringToOracleType(ByVal DescriptionOfOracleType As String) As OracleType

        Try
            ' Matching is exact and case-sensitive against OracleType member names. For
            ' example, "Number" matches, but "NUMBER" throws.
            Select Case DescriptionOfOracleType
                Case OracleType.BFile.ToString() : Return OracleType.BFile
                Case OracleType.Blob.ToString() : Return OracleType.Blob
                Case OracleType.Byte.ToString() : Return OracleType.Byte
                Case OracleType.Char.ToString() : Return OracleType.Char
                Case OracleType.Clob.ToString() : Return OracleType.Clob
                Case OracleType.Cursor.ToString() : Return OracleType.Cursor
                Case OracleType.DateTime.ToString() : Return OracleType.DateTime
                Case OracleType.Double.ToString() : Return OracleType.Double
                Case OracleType.Float.ToString() : Return OracleType.Float
                Case OracleType.Int16.ToString() : Return OracleType.Int16
                Case OracleType.Int32.ToString() : Return OracleType.Int32
                Case OracleType.IntervalDayToSecond.ToString() : Return OracleType.IntervalDayToSecond
                Case OracleType.IntervalYearToMonth.ToString() : Return OracleType.IntervalYearToMonth
                Case OracleType.LongRaw.ToString() : Return OracleType.LongRaw
                Case OracleType.LongVarChar.ToString() : Return OracleType.LongVarChar
                Case OracleType.NChar.ToString() : Return OracleType.NChar
                Case OracleType.NClob.ToString() : Return OracleType.NClob
                Case OracleType.Number.ToString() : Return OracleType.Number
                Case OracleType.NVarChar.ToString() : Return OracleType.NVarChar
                Case OracleType.Raw.ToString() : Return OracleType.Raw
                Case OracleType.RowId.ToString() : Return OracleType.RowId
                Case OracleType.SByte.ToString() : Return OracleType.SByte
                Case OracleType.Timestamp.ToString() : Return OracleType.Timestamp
                Case OracleType.TimestampLocal.ToString() : Return OracleType.TimestampLocal
                Case OracleType.TimestampWithTZ.ToString() : Return OracleType.TimestampWithTZ
                Case OracleType.UInt16.ToString() : Return OracleType.UInt16
                Case OracleType.UInt32.ToString() : Return OracleType.UInt32
                Case OracleType.VarChar.ToString() : Return OracleType.VarChar
                Case Else
                    Throw New Exception("DescriptionOfOracleType case error.")
            End Select
        Catch Err As Exception
            RaiseException(Err)
        End Try

    End Function
    ''' <summary>
    ''' Convert EnumIndex to OraclDBType
    ''' </summary>
    ''' <param name="EnumIndex">EnumIndex parameter</param>
    ''' <returns>OracleType</returns>
    Public Shared Function EnumIndexToOracleType(ByVal EnumIndex As Short) As OracleType
        Try
            ' The same rule applies here: 0 to 27 are positions in this table, not OracleType
            ' values. Anything outside that range throws.
            Select Case EnumIndex
                Case 0
                    Return OracleType.BFile
                Case 1
                    Return OracleType.Blob
                Case 2
                    Return OracleType.Byte
                Case 3
                    Return OracleType.Char
                Case 4
                    Return OracleType.Clob
                Case 5
                    Return OracleType.Cursor
                Case 6
                    Return OracleType.DateTime
                Case 7
                    Return OracleType.Double
                Case 8
                    Return OracleType.Float
                Case 9
                    Return OracleType.Int16
                Case 10
                    Return OracleType.Int32
                Case 11
                    Return OracleType.IntervalDayToSecond
                Case 12
                    Return OracleType.IntervalYearToMonth
                Case 13
                    Return OracleType.LongRaw
                Case 14
                    Return OracleType.LongVarChar
                Case 15
                    Return OracleType.NChar
                Case 16
                    Return OracleType.NClob
                Case 17
                    Return OracleType.Number
                Case 18
                    Return OracleType.NVarChar
                Case 19
                    Return OracleType.Raw
                Case 20
                    Return OracleType.RowId
                Case 21
                    Return OracleType.SByte
                Case 22
                    Return OracleType.Timestamp
                Case 23
                    Return OracleType.TimestampLocal
                Case 24
                    Return OracleType.TimestampWithTZ
                Case 25
                    Return OracleType.UInt16
                Case 26
                    Return OracleType.UInt32
                Case 27
                    Return OracleType.VarChar
                Case Else
                    Throw New Exception("EnumIndex case error.")
            End Select

        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

#End Region

#End Region

#Region " Shared Methods "
    ''' <summary>
    ''' Convert Numric DatabaseProductType to readable Description
    ''' </summary>
    ''' <param name="Type">Database Product Type</param>
    ''' <returns>Database Product name</returns>
    Public Shared Function DatabaseProductTypeToDescription(ByVal Type As DatabaseProductType) As String
        Try

            Select Case Type
                Case DatabaseProductType.MSSQLServer2005
                    Return "Microsoft SQL Server 2005"
                Case DatabaseProductType.MSSQLServer2000
                    Return "Microsoft SQL Server 2000"
                Case DatabaseProductType.MSSQLServer7
                    Return "Microsoft SQL Server 7"
                Case DatabaseProductType.MSSQLSServerMSDE
                    Return "Microsoft SQL Server Desktop Engine "

                Case DatabaseProductType.ORACLE8
                    Return "Oracle 8"
                Case DatabaseProductType.ORACLE9
                    Return "Oracle 9"
                Case DatabaseProductType.ORACLE10
                    Return "Oracle 10"
                Case DatabaseProductType.DB2v8
                    Return "IBM DB2"
                Case DatabaseProductType.MySQL
                    Return "MySQL"
                Case DatabaseProductType.MSAccess
                    Return "Microsoft Access"
                Case DatabaseProductType.MSFoxpro
                    Return "Microsoft FoxPro"
                ' None gives the text "Error." instead of an exception, so callers still get a
                ' string. Only values not listed here throw.
                Case DatabaseProductType.None
                    Return "Error."

                Case Else
                    Throw New Exception("Type As DatabaseProductType - case error.")
            End Select
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function
#End Region

#Region " Error Handlers "

    ''' <summary>
    ''' Every method sends its failures here. If Xception.Handler returns without throwing, the
    ''' calling function leaves its Catch block and returns Nothing or the zero value of its
    ''' enum type, which may be the same as a valid member.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal Ex As Exception)
        Try
            Xception.Handler(Ex)
        Catch Fatal As Exception
            ' This runs only when Xception.Handler itself throws. The original exception is
            ' then lost and only the handler's own message is logged under this source name.
            ' An exception from this call is not caught and goes back to the caller.
            EventLog.WriteEntry("ValreRa.NetzFrame.Data.base.Objects.DBConvert", Fatal.Message, EventLogEntryType.Error)
        End Try
    End Sub

#End Region

End Class
