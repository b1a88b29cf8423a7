' Turns a procedure name and a DataTable of parameter rows into a provider-specific
' stored-procedure object. BuildSproc picks the builder from DatabaseProductType: every SQL Server
' value shares one builder, the Oracle values share another, and DB2, Access and FoxPro have one
' each. Each builder walks the rows in order, reads the Name, Value, Type, Size and Direction
' columns, and adds one parameter per row. It returns the object as the common StoredProcedure
' type. Failures go to the inherited RaiseException; if that call returns, the function result is
' left at Nothing.
Option Explicit On 
Option Strict On

Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Syztem

Imports System.Data
Imports System.Data.SqlDbType
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbType
Imports System.Data.OracleClient
Imports System.Data.OracleClient.OracleType
Imports IBM.Data.DB2
Imports IBM.Data.DB2.DB2Type

Public Class Sprocket : Inherits ObjectZ

#Region " Methods "


      ''' <summary>
      ''' Several enum values map to the same builder, so a further product version needs only
      ''' another Case that points at its family's builder.
      ''' </summary>
      Public Function BuildSproc(ByVal SprocName As String, ByVal SprocParamsDataTable As DataTable, ByVal DatabaseProductType As DatabaseProductType) As StoredProcedure

            Try
            ' Throwing here jumps to this method's own Catch. A zero product type is therefore
            ' reported through RaiseException like any builder failure, and nothing is assigned to
            ' BuildSproc.
            If DatabaseProductType = 0 Then
                Throw New Exception("DatabaseProductType.None")
            End If

            Select Case DatabaseProductType
                Case DatabaseProductType.SQLServer
                    BuildSproc = BuildSQLServerSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.SQLServer2000
                    BuildSproc = BuildSQLServerSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.SQLServer2005
                    BuildSproc = BuildSQLServerSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.SQLServer2008
                    BuildSproc = BuildSQLServerSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.Oracle
                    BuildSproc = BuildOracleSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.Oracle8i
                    BuildSproc = BuildOracleSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.Oracle9i
                    BuildSproc = BuildOracleSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.DB2
                    BuildSproc = BuildDB2Sproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.Access
                    BuildSproc = BuildAccessSproc(SprocName, SprocParamsDataTable)

                Case DatabaseProductType.FoxPro
                    BuildSproc = BuildFoxProSproc(SprocName, SprocParamsDataTable)

                ' Values with no case are reported without throwing; the function still yields
                ' Nothing if RaiseException returns.
                Case Else
                    RaiseException("Error : BuildSproc() CASE Error.", ExceptionType.Exception)

            End Select

            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Function

    ''' <summary>
    ''' The Type and Direction cells are strings that DBConvert maps to SqlDbType and
    ''' ParameterDirection. A Nothing table yields a procedure with no parameters. An empty table
    ''' gives lastcount = -1, so the loop body never runs.
    ''' </summary>
    Private Function BuildSQLServerSproc(ByVal SprocName As String, ByVal SprocParamDataTable As DataTable) As StoredProcedure

        Try
            Dim DesiredSproc As SQLServerStoredProcedure = New StoredProcedure(SprocName)

            If SprocParamDataTable Is Nothing = False Then

                Dim count As Integer
                Dim lastcount As Integer

                Dim SqlType As System.Data.SqlDbType
                Dim ParameterDirection As System.Data.ParameterDirection
                Dim Size As Short

                Dim row As DataRow
                Dim value As Object
                Dim name As String

                lastcount = SprocParamDataTable.Rows.Count - 1

                ' Parameters are added in row order, so the table's row sequence sets their order
                ' in the procedure.
                For count = 0 To lastcount

                    row = SprocParamDataTable.Rows(count)

                    ' A table that lacks any of the five columns makes the row lookup throw, and
                    ' that also ends in the Catch.
                    name = CType(row("Name"), String)
                    ' Value is passed without conversion, so a DBNull cell stays DBNull.
                    value = row("Value")
                    SqlType = DBConvert.StringToSqlDbType(CType(row("Type"), String))
                    ' Size is narrowed to Short. A cell holding 40000, which is above 32767,
                    ' throws an overflow that lands in the Catch and leaves the result Nothing if
                    ' RaiseException returns.
                    Size = CType(row("Size"), Short)
                    ParameterDirection = DBConvert.StringToParameterDirection(CType(row("Direction"), String))

                    DesiredSproc.Parameters.Add(name, value, SqlType, Size, ParameterDirection)

                Next

            End If

            ' Returned as the base StoredProcedure so that BuildSproc can hand back any provider's
            ' object through one return type.
            BuildSQLServerSproc = DirectCast(DesiredSproc, StoredProcedure)

        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same pattern as the SQL Server builder, with the Type string mapped through
    ''' DBConvert.StringToOracleType.
    ''' </summary>
    Private Function BuildOracleSproc(ByVal SprocName As String, ByVal SprocParamDataTable As DataTable) As StoredProcedure
        Try
            Dim DesiredSproc As OracleStoredProcedure = New StoredProcedure(SprocName)

            If SprocParamDataTable Is Nothing = False Then

                Dim count As Integer
                Dim lastcount As Integer

                Dim OracleType As System.Data.OracleClient.OracleType
                Dim ParameterDirection As System.Data.ParameterDirection
                Dim Size As Short

                Dim row As DataRow
                Dim value As Object
                Dim name As String

                lastcount = SprocParamDataTable.Rows.Count - 1

                For count = 0 To lastcount

                    row = SprocParamDataTable.Rows(count)

                    name = CType(row("Name"), String)
                    value = row("Value")
                    OracleType = DBConvert.StringToOracleType(CType(row("Type"), String))
                    Size = CType(row("Size"), Short)
                    ParameterDirection = DBConvert.StringToParameterDirection(CType(row("Direction"), String))

                    DesiredSproc.Parameters.Add(name, value, OracleType, Size, ParameterDirection)

                Next

            End If

            BuildOracleSproc = DirectCast(DesiredSproc, StoredProcedure)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the SQL Server and Oracle builders, this one casts the Type cell straight to DB2Type
    ''' instead of parsing it by name. The cell must therefore hold a value that converts to the
    ''' enum's underlying integer; a non-numeric type name fails the cast and goes to the Catch.
    ''' </summary>
    Private Function BuildDB2Sproc(ByVal SprocName As String, ByVal SprocParamDataTable As DataTable) As StoredProcedure
        Try
            Dim DesiredSproc As DB2StoredProcedure = New StoredProcedure(SprocName)

            If SprocParamDataTable Is Nothing = False Then

                Dim count As Integer
                Dim lastcount As Integer

                Dim DB2Type As IBM.Data.DB2.DB2Type
                Dim ParameterDirection As System.Data.ParameterDirection
                Dim Size As Short

                Dim row As DataRow
                Dim value As Object
                Dim name As String

                lastcount = SprocParamDataTable.Rows.Count - 1

                For count = 0 To lastcount

                    row = SprocParamDataTable.Rows(count)

                    name = CType(row("Name"), String)
                    value = row("Value")
                    DB2Type = CType(row("Type"), IBM.Data.DB2.DB2Type)
                    Size = CType(row("Size"), Short)
                    ' Direction is still parsed from a string, even though Type is cast directly.
                    ParameterDirection = DBConvert.StringToParameterDirection(CType(row("Direction"), String))

                    DesiredSproc.Parameters.Add(name, value, DB2Type, Size, ParameterDirection)

                Next

            End If

            BuildDB2Sproc = DirectCast(DesiredSproc, StoredProcedure)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Access parameters use OleDbType, again cast directly from the Type cell, so the DB2
    ''' builder's numeric-value rule applies here too.
    ''' </summary>
    Private Function BuildAccessSproc(ByVal SprocName As String, ByVal SprocParamDataTable As DataTable) As StoredProcedure
        Try
            Dim DesiredSproc As AccessStoredProcedure = New StoredProcedure(SprocName)

            If SprocParamDataTable Is Nothing = False Then

                Dim count As Integer
                Dim lastcount As Integer

                Dim OleDbType As System.Data.OleDb.OleDbType
                Dim ParameterDirection As System.Data.ParameterDirection
                Dim Size As Short

                Dim row As DataRow
                Dim value As Object
                Dim name As String

                lastcount = SprocParamDataTable.Rows.Count - 1

                For count = 0 To lastcount

                    row = SprocParamDataTable.Rows(count)

                    name = CType(row("Name"), String)
                    value = row("Value")
                    OleDbType = CType(row("Type"), System.Data.OleDb.OleDbType)
                    Size = CType(row("Size"), Short)
                    ParameterDirection = DBConvert.StringToParameterDirection(CType(row("Direction"), String))

                    DesiredSproc.Parameters.Add(name, value, OleDbType, Size, ParameterDirection)

                Next

            End If

            BuildAccessSproc = DirectCast(DesiredSproc, StoredProcedure)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' FoxPro shares the OleDb type set with Access and uses the same direct cast of the Type cell;
    ''' only the procedure class differs.
    ''' </summary>
    Private Function BuildFoxProSproc(ByVal SprocName As String, ByVal SprocParamDataTable As DataTable) As StoredProcedure
        Try
            Dim DesiredSproc As FoxproStoredProcedure = New StoredProcedure(SprocName)

            If SprocParamDataTable Is Nothing = False Then

                Dim count As Integer
                Dim lastcount As Integer

                Dim FoxProType As System.Data.OleDb.OleDbType
                Dim ParameterDirection As System.Data.ParameterDirection
                Dim Size As Short

                Dim row As DataRow
                Dim value As Object
                Dim name As String

                lastcount = SprocParamDataTable.Rows.Count - 1

                For count = 0 To lastcount

                    row = SprocParamDataTable.Rows(count)

                    name = CType(row("Name"), String)
                    value = row("Value")
                    FoxProType = CType(row("Type"), System.Data.OleDb.OleDbType)
                    Size = CType(row("Size"), Short)
                    ParameterDirection = DBConvert.StringToParameterDirection(CType(row("Direction"), String))

                    DesiredSproc.Parameters.Add(name, value, FoxProType, Size, ParameterDirection)

                Next

            End If

            BuildFoxProSproc = DirectCast(DesiredSproc, StoredProcedure)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

#End Region

End Class
