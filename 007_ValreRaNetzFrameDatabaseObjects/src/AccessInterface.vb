' Declares the contract for an Access stored procedure and its parameter collection, with each
' parameter typed as an OleDbType. (19)
Imports System.Data.OleDb

Public Interface AccessParams
    Sub GoTop()
    ReadOnly Property EOC() As Boolean
    Sub Add(ByVal Name As String, ByVal Value As Object, ByVal AccessType As OleDbType, ByVal Size As Integer, ByVal ParameterDirection As ParameterDirection)
    ''' <summary>
    ''' Default, so callers can write Params("name") for a parameter. (9)
    ''' </summary>
    Default ReadOnly Property Value(ByVal Key As String) As Access_SprocParam
    Sub Clear()
End Interface

Public Interface AccessStoredProcedure
    ReadOnly Property Name() As String
    Property Parameters() As AccessParams
    ReadOnly Property NextParameter() As Access_SprocParam
End Interface
