' Declares the contract for a FoxPro stored procedure and its parameter collection, with each
' parameter typed as an OleDbType. (19)
Imports System.Data.OleDb

Public Interface FoxProParams
    Sub GoTop()
    ReadOnly Property EOC() As Boolean
    Sub Add(ByVal Name As String, ByVal Value As Object, ByVal FoxProType As OleDbType, ByVal Size As Integer, ByVal ParameterDirection As ParameterDirection)
    ''' <summary>
    ''' Default, so callers can write Params("name") for a parameter. (9)
    ''' </summary>
    Default ReadOnly Property Value(ByVal Key As String) As FoxPro_SprocParam
    Sub Clear()
End Interface

Public Interface FoxproStoredProcedure
    ReadOnly Property Name() As String
    Property Parameters() As FoxProParams
    ReadOnly Property NextParameter() As FoxPro_SprocParam
End Interface
