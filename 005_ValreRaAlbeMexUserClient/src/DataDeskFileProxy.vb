' Declares how stored-procedure or query files are picked, run singly or as a batch, and
' cancelled. Results never come back from these methods; each result kind arrives through its own
' event, alongside the BeginExecute and EndExecute events.
Option Explicit On 
Option Strict On

Imports ValreRa.NetzFrame.Data.base.Objects
Imports System.Data

Public Interface DataDeskFileProxy

#Region " Events "


    Event StoredProcedureOutputs(ByVal SprocOutputs As SprocOutputs)


    Event StoredProcedureReturn(ByVal SprocReturn As Object)


    Event Print(ByVal Message As PrintMessage)


    Event ScalarValueReturn(ByVal Result As Object)


    Event RowsAffectedReturn(ByVal Result As Integer)


    Event IdentityReturn(ByVal Result As Integer)


    Event DataSetReturn(ByVal Result As DataSet)


    Event DataTableReturn(ByVal Result As DataTable)


    Event BeginExecute()


    Event EndExecute()


#End Region

#Region " Methods "


    Function OpenFileDialog() As Integer


    Sub Execute(ByVal DataDeskSprocOrQueryFileName As String)


    Sub Execute(ByVal DataDeskSprocOrQueryFileNames() As String)


    Sub Cancel()


#End Region

End Interface
