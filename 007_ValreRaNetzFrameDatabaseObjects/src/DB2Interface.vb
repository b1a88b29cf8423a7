' Declares the contract for a DB2 stored procedure and its parameter collection, with each
' parameter typed as a DB2Type. (19)
Imports IBM.Data.DB2

Public Interface DB2Params
    Sub GoTop()
    ReadOnly Property EOC() As Boolean
    Sub Add(ByVal Name As String, ByVal Value As Object, ByVal DB2Type As DB2Type, ByVal Size As Integer, ByVal ParameterDirection As ParameterDirection)
    Default ReadOnly Property Value(ByVal Key As String) As DB2_SprocParam
    Sub Clear()
End Interface


Public Interface DB2StoredProcedure
    ReadOnly Property Name() As String
    ''' <summary>
    ''' Settable, so a filled collection can be attached to the procedure. (11)
    ''' </summary>
    Property Parameters() As DB2Params
    ReadOnly Property NextParameter() As DB2_SprocParam
End Interface
