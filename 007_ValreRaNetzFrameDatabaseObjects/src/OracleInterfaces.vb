' Declares the contract for an Oracle stored procedure and its parameter collection, with each
' parameter typed as an OracleType. (19)
Imports System.Data.OracleClient

Public Interface OracleParams
    Sub GoTop()
    ReadOnly Property EOC() As Boolean
    Sub Add(ByVal Name As String, ByVal Value As Object, ByVal OracleType As OracleType, ByVal Size As Integer, ByVal ParameterDirection As ParameterDirection)
    ''' <summary>
    ''' Default, so callers can write Params("name") for a parameter. (9)
    ''' </summary>
    Default ReadOnly Property Value(ByVal Key As String) As ORACLE_SprocParam
    Sub Clear()
End Interface

Public Interface OracleStoredProcedure
    ReadOnly Property Name() As String
    Property Parameters() As OracleParams
    ReadOnly Property NextParameter() As ORACLE_SprocParam
End Interface
