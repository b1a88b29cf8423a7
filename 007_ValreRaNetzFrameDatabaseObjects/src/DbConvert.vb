Imports ValreRa.NetzFrame.Exceptions
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data

''' <summary> Module DBConvert - convertor helper methods for data. </summary>
''' <remarks> Versions 1.0.1 </remarks>
<Serializable()> Public Module DbConvert
    ''' <summary> Convert DbType to SqlDbType. </summary>
    ''' <param name="[type]">the DbType you wana convert to SqlDbType.</param>
    ''' <returns>the x value (SqlDbType).</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function DbTypeToSqlDbType(ByVal [type] As DbType) As SqlDbType
        ' The mapping is many-to-one, for example String and AnsiString both give VarChar, so the
        ' result cannot be turned back into the original DbType.
        Select Case [type]
            Case DbType.AnsiString : Return SqlDbType.VarChar
            Case DbType.AnsiStringFixedLength : Return SqlDbType.Char
            Case DbType.Binary : Return SqlDbType.Binary
            Case DbType.Boolean : Return SqlDbType.Bit
            Case DbType.Byte : Return SqlDbType.TinyInt
            Case DbType.Currency : Return SqlDbType.Money
            Case DbType.Date : Return SqlDbType.Date
            Case DbType.DateTime : Return SqlDbType.DateTime
            Case DbType.DateTime2 : Return SqlDbType.DateTime2
            Case DbType.DateTimeOffset : Return SqlDbType.DateTimeOffset
            Case DbType.Decimal : Return SqlDbType.Decimal
            Case DbType.Double : Return SqlDbType.Float
            Case DbType.Guid : Return SqlDbType.UniqueIdentifier
            Case DbType.Int16 : Return SqlDbType.SmallInt
            Case DbType.Int32 : Return SqlDbType.Int
            Case DbType.Int64 : Return SqlDbType.BigInt
            Case DbType.Object : Return SqlDbType.Udt
            Case DbType.SByte : Return SqlDbType.SmallInt
            Case DbType.Single : Return SqlDbType.Real
            Case DbType.String : Return SqlDbType.VarChar
            Case DbType.StringFixedLength : Return SqlDbType.Char
            Case DbType.Time : Return SqlDbType.Time
            Case DbType.UInt16 : Return SqlDbType.Int
            Case DbType.UInt32 : Return SqlDbType.BigInt
            Case DbType.UInt64 : Return SqlDbType.Decimal
            Case DbType.VarNumeric : Return SqlDbType.Variant
            Case DbType.Xml : Return SqlDbType.Xml
            ' Unlisted DbType values fall back to BigInt instead of throwing, unlike the other
            ' converters in this module.
            Case Else : Return SqlDbType.BigInt
        End Select
    End Function
    ''' <summary> Convert reader to DataTable. </summary>
    ''' <param name="reader">reader to convert.</param>
    ''' <returns>filled DataTable.</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function ReaderToDataTable(ByRef reader As SqlDataReader) As DataTable
        Dim schemaTable As DataTable
        Dim readerDataTable As DataTable
        Dim list As ArrayList
        Dim i, x, k As Integer

        ' GetSchemaTable gives one row per result column in column order; only rows not yet read
        ' by the caller are copied.
        schemaTable = reader.GetSchemaTable
        readerDataTable = New DataTable()
        list = New ArrayList()
        k = schemaTable.Rows.Count - 1

        For i = 0 To k
            ' The flags become real constraints: Rows.Add throws ConstraintException for a
            ' duplicate in a Unique column and NoNullAllowedException for a null where AllowDBNull
            ' is False. Each column takes the reader's type.
            Dim col = New DataColumn With {.ColumnName = schemaTable.Rows(i)("ColumnName").ToString,
                   .DataType = CType(schemaTable.Rows(i)("DataType"), Type),
                   .Unique = Convert.ToBoolean(schemaTable.Rows(i)("IsUnique").ToString),
                   .AllowDBNull = Convert.ToBoolean(schemaTable.Rows(i)("AllowDBNull").ToString),
                   .ReadOnly = Convert.ToBoolean(schemaTable.Rows(i)("IsReadOnly").ToString)}
            list.Add(col.ColumnName)
            ' A repeated name, as in a join selecting a.Id and b.Id, is cleared so that the table
            ' gives that column a default name, as it does for an unnamed column.
            If readerDataTable.Columns.Contains(col.ColumnName) Then col.ColumnName = ""
            readerDataTable.Columns.Add(col)
        Next

        x = list.Count - 1

        ' Only the current result set is read; the reader is not closed here, so closing it stays
        ' with the caller.
        While reader.Read
            Dim dr As DataRow = readerDataTable.NewRow()

            For j As Integer = 0 To x
                ' The columns are in schema order, so position j refers to the same column in both
                ' the reader and the table.
                dr(j) = reader(j)
            Next
            readerDataTable.Rows.Add(dr)
        End While
        Return readerDataTable
    End Function
    ''' <summary> Convert Type to DbType. </summary>
    ''' <param name="type">type you wana convert to DbType.</param>
    ''' <returns>x value (DbType)</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function TypeToDbType(ByVal type As Type) As DbType
        ' The match is on the full lowercased type name, so any type but the four listed throws
        ' AppException, including nullable ones such as "system.nullable`1[system.int32]".
        Dim s As String = type.ToString.ToLower
        Select Case s
            Case "system.string" : Return DbType.AnsiString
            Case "system.int16" : Return DbType.Int16
            Case "system.int32" : Return DbType.Int32
            Case "system.int64" : Return DbType.Int64
            Case Else : Throw New AppException("Type.ToString.ToLower case error.")
        End Select
    End Function
    ''' <summary> Convert Type as SqlDbType. </summary>
    ''' <param name="type">type you wana convert to SqlDbType.</param>
    ''' <returns>x value (SqlDbType)</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function TypeToSqldbType(ByVal type As Type) As System.Data.SqlDbType
        Dim s As String = type.ToString.ToLower
        Select Case s
            Case "system.string" : Return SqlDbType.VarChar
            ' Int16 widens to Int, which holds every Int16 value.
            Case "system.int16" : Return SqlDbType.Int
            Case "system.int32" : Return SqlDbType.Int
            Case "system.int64" : Return SqlDbType.BigInt
            Case "system.char" : Return SqlDbType.Char
            Case Else : Throw New AppException("Type.ToString.ToLower case error.")
        End Select
    End Function
    ''' <summary> Convert string as SqlDbType. </summary>
    ''' <param name="descriptionOfSqlDbType">descriptionOfSqlDbType you wana convert to SqlDbType.</param>
    ''' <returns>x value (SqlDbType)</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function StringToSqlDbType(ByVal descriptionOfSqlDbType As String) As SqlDbType
        ' The match is exact and case-sensitive against the enum names: "NVarChar" matches but
        ' "nvarchar" throws. Only these 24 names are accepted, so Date or Xml throw.
        Dim s As String = descriptionOfSqlDbType
        If s = SqlDbType.BigInt.ToString Then Return SqlDbType.BigInt
        If s = SqlDbType.Binary.ToString Then Return SqlDbType.Binary
        If s = SqlDbType.Bit.ToString Then Return SqlDbType.Bit
        If s = SqlDbType.Char.ToString Then Return SqlDbType.Char
        If s = SqlDbType.DateTime.ToString Then Return SqlDbType.DateTime
        If s = SqlDbType.Decimal.ToString Then Return SqlDbType.Decimal
        If s = SqlDbType.Float.ToString Then Return SqlDbType.Float
        If s = SqlDbType.Int.ToString Then Return SqlDbType.Int
        If s = SqlDbType.Image.ToString Then Return SqlDbType.Image
        If s = SqlDbType.Money.ToString Then Return SqlDbType.Money
        If s = SqlDbType.NChar.ToString Then Return SqlDbType.NChar
        If s = SqlDbType.NText.ToString Then Return SqlDbType.NText
        If s = SqlDbType.NVarChar.ToString Then Return SqlDbType.NVarChar
        If s = SqlDbType.Real.ToString Then Return SqlDbType.Real
        If s = SqlDbType.SmallDateTime.ToString Then Return SqlDbType.SmallDateTime
        If s = SqlDbType.SmallInt.ToString Then Return SqlDbType.SmallInt
        If s = SqlDbType.SmallMoney.ToString Then Return SqlDbType.SmallMoney
        If s = SqlDbType.Text.ToString Then Return SqlDbType.Text
        If s = SqlDbType.Timestamp.ToString Then Return SqlDbType.Timestamp
        If s = SqlDbType.TinyInt.ToString Then Return SqlDbType.TinyInt
        If s = SqlDbType.UniqueIdentifier.ToString Then Return SqlDbType.UniqueIdentifier
        If s = SqlDbType.VarBinary.ToString Then Return SqlDbType.VarBinary
        If s = SqlDbType.VarChar.ToString Then Return SqlDbType.VarChar
        If s = SqlDbType.Variant.ToString Then Return SqlDbType.Variant
        Throw New AppException("DescriptionOfSQLDbType case error.")
    End Function
    ''' <summary> Convert enum index to SqlDbType. </summary>
    ''' <param name="enumIndex">enum index.</param>
    ''' <returns>x value (SqlDbType)</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function EnumIndexToSqlDbType(ByVal enumIndex As Int16) As SqlDbType
        ' The index is a position in this list, which has the same order as StringToSqlDbType, and
        ' not the numeric SqlDbType value: 7 returns Int, whose enum value is 8.
        Select Case enumIndex
            Case 0 : Return SqlDbType.BigInt
            Case 1 : Return SqlDbType.Binary
            Case 2 : Return SqlDbType.Bit
            Case 3 : Return SqlDbType.Char
            Case 4 : Return SqlDbType.DateTime
            Case 5 : Return SqlDbType.Decimal
            Case 6 : Return SqlDbType.Float
            Case 7 : Return SqlDbType.Int
            Case 8 : Return SqlDbType.Image
            Case 9 : Return SqlDbType.Money
            Case 10 : Return SqlDbType.NChar
            Case 11 : Return SqlDbType.NText
            Case 12 : Return SqlDbType.NVarChar
            Case 13 : Return SqlDbType.Real
            Case 14 : Return SqlDbType.SmallDateTime
            Case 15 : Return SqlDbType.SmallInt
            Case 16 : Return SqlDbType.SmallMoney
            Case 17 : Return SqlDbType.Text
            Case 18 : Return SqlDbType.Timestamp
            Case 19 : Return SqlDbType.TinyInt
            Case 20 : Return SqlDbType.UniqueIdentifier
            Case 21 : Return SqlDbType.VarBinary
            Case 22 : Return SqlDbType.VarChar
            Case 23 : Return SqlDbType.Variant
            Case Else : Throw New AppException("EnumIndex case error.")
        End Select
    End Function
    ''' <summary> Convert string as ParameterDirection. </summary>
    ''' <param name="paramDirection">param direction.</param>
    ''' <returns>x value (ParameterDirection)</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function StringToParameterDirection(ByVal paramDirection As String) As ParameterDirection
        ' The match is exact and case-sensitive against the enum names, so "input" throws
        ' AppException.
        Dim s As String = paramDirection
        If s = ParameterDirection.Input.ToString Then Return ParameterDirection.Input
        If s = ParameterDirection.InputOutput.ToString Then Return ParameterDirection.InputOutput
        If s = ParameterDirection.Output.ToString Then Return ParameterDirection.Output
        If s = ParameterDirection.ReturnValue.ToString Then Return ParameterDirection.ReturnValue
        Throw New AppException("ParamDirection case error.")
    End Function
    ''' <summary> Convert DatabaseProductType as String </summary>
    ''' <param name="type">the DatabaseProductType wana convert to String.</param>
    ''' <returns>x value (String).</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function DatabaseProductTypeToDescription(ByVal type As DatabaseProductType) As String
        ' These strings must stay identical to the cases in DatabaseDescriptionToProductType so
        ' that a description can be turned back into its type.
        Select Case type
            Case DatabaseProductType.Mssql : Return "Microsoft SQL Server"
            Case DatabaseProductType.Oracle : Return "Oracle Database"
            Case DatabaseProductType.Db2 : Return "IBM DB2"
            Case DatabaseProductType.MySql : Return "MySQL Server"
            Case DatabaseProductType.MsAccess : Return "Microsoft Access"
            Case DatabaseProductType.MsFoxpro : Return "Microsoft FoxPro"
            Case DatabaseProductType.Error : Return "Error."
            Case Else
                Throw New AppException("Type As DatabaseProductType - case error.")
        End Select
    End Function
    ''' <summary> Convert String as DatabaseProducType. </summary>
    ''' <param name="description">the string wana convert to DatabaseProductType.</param>
    ''' <returns>x value (DatabaseProducType).</returns>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Function DatabaseDescriptionToProductType(ByVal description As String) As DatabaseProductType
        Select Case description
            Case "Microsoft SQL Server" : Return DatabaseProductType.Mssql
            Case "Oracle Database" : Return DatabaseProductType.Oracle
            Case "IBM DB2" : Return DatabaseProductType.Db2
            Case "MySQL Server" : Return DatabaseProductType.MySql
            Case "Microsoft Access" : Return DatabaseProductType.MsAccess
            Case "Microsoft FoxPro" : Return DatabaseProductType.MsFoxpro
            Case "None" : Return DatabaseProductType.None
            Case Else
                Throw New AppException("Description As String - case error.")
        End Select
    End Function
End Module
