' Declares the contract for a SQL Server stored procedure and its parameter collection, with each
' parameter typed as a SqlDbType. (20)
Imports System.Data.SqlClient

Public Interface SQLServerParams
    Sub GoTop()
    ReadOnly Property EOC() As Boolean
    Sub Add(ByVal Name As String, ByVal Value As Object, ByVal SqlDBType As SqlDbType, ByVal Size As Integer, ByVal ParameterDirection As ParameterDirection)
    ''' <summary>
    ''' Default, so callers can write Params("name") for a parameter. (9)
    ''' </summary>
    Default ReadOnly Property Value(ByVal Key As String) As SQLServer_SprocParam
    Sub Clear()
End Interface

Public Interface SQLServerStoredProcedure
    ReadOnly Property Name() As String
    ''' <summary>
    ''' Settable, so a filled collection can be attached to the procedure. (10)
    ''' </summary>
    Property Parameters() As SQLServerParams
    ReadOnly Property NextParameter() As SQLServer_SprocParam
End Interface
