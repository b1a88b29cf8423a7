Imports System.Data
Imports ValreRa.NetzFrame.Data.base.Objects

Namespace User.Com

    ''' <summary>
    ''' What a stored procedure run on the data server hands back: its output parameters and its
    ''' return value, and the table or set it selected.
    ''' </summary>
    <Serializable()> Public Structure StoredProcedureReturns
        Public RtnSprocOutputs As SprocOutputs
        Public RtnSprocReturned As Object
    End Structure

    <Serializable()> Public Structure StoredProcedureReturnsWithDataTable
        Public RtnSprocOutputs As SprocOutputs
        Public RtnSprocReturned As Object
        Public RtnDataTable As DataTable
    End Structure

    <Serializable()> Public Structure StoredProcedureReturnsWithDataSet
        Public RtnSprocOutputs As SprocOutputs
        Public RtnSprocReturned As Object
        Public RtnDataSet As DataSet
    End Structure

End Namespace
