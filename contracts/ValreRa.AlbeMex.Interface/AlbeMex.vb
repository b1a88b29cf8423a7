Imports System.Data
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.AlbeMex.User.Com

Namespace [Interface]

    ''' <summary>
    ''' The data server as its remote clients see it: queries and stored procedures run on the
    ''' database that the WWD key names (004 Base serves it, 005 Proxy calls it).
    ''' </summary>
    Public Interface AlbeMex

        ReadOnly Property CanConnect() As Boolean
        ReadOnly Property CanConnect(ByVal WWDKey As String) As Boolean
        ReadOnly Property CanConnect(ByVal WWDKey As String, ByVal Ping As Boolean) As Ping
        Function Enable(ByVal Port As Short) As BoolMessage

        Function Execute(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturns
        Function ExecuteForDataTable(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturnsWithDataTable
        Function ExecuteForDataSet(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturnsWithDataSet

        Sub Execute(ByVal Query As String, ByVal WWDKey As String)
        Function ExecuteForDataTable(ByVal Query As String, ByVal WWDKey As String) As DataTable
        Function ExecuteForDataSet(ByVal Query As String, ByVal WWDKey As String) As DataSet
        Function ExecuteForRowsAffected(ByVal Query As String, ByVal WWDKey As String) As Integer
        Function ExecuteForScalarValue(ByVal Query As String, ByVal WWDKey As String) As Object
        Function ExecuteForIdentity(ByVal Query As String, ByVal WWDKey As String) As Integer

    End Interface

End Namespace

Namespace Admin.Interface

    ''' <summary>
    ''' The switch of the data server's SSL stub that the host keeps on (040 Stub serves it, 037
    ''' Proxy calls it).
    ''' </summary>
    Public Interface WWD_SSLServer_Administration

        ReadOnly Property CanConnect() As Boolean
        ReadOnly Property Enabled() As BoolMessage
        Function Enable(ByVal Port As Short) As BoolMessage

    End Interface

End Namespace
