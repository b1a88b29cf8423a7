' Declares the contract for a MySQL stored procedure and its parameters, typed as OleDbType to
' match the OLE DB provider value MySql maps to. (23)
Imports System.Data.OleDb

Public Interface MySQLParams
    Sub GoTop()
    ReadOnly Property EOC() As Boolean
    Sub Add(ByVal Name As String, ByVal Value As Object, ByVal MySQLType As OleDbType, ByVal Size As Integer, ByVal ParameterDirection As ParameterDirection)
    Default ReadOnly Property Value(ByVal Key As String) As MySQL_SprocParam
    Sub Clear()
End Interface

Public Interface MySQLStoredProcedure
    ReadOnly Property Name() As String
    ''' <summary>
    ''' Settable, so a filled collection can be attached to the procedure. (10)
    ''' </summary>
    Property Parameters() As MySQLParams
    ReadOnly Property NextParameter() As MySQL_SprocParam
End Interface
