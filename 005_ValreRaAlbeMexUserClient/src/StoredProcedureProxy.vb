Option Explicit On 
Option Strict On

Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.base
Imports ValreRa.NetzFrame.Data.base.Objects
Imports System.Data

''' <summary>
''' Declares a contract for running a stored procedure under a key string, giving no result, a
''' DataTable or a DataSet, with outputs, the return value and print messages exposed as events.
''' </summary>
Public Interface StoredProcedureProxy

#Region " Events "

    Event StoredProcedureOutputs(ByVal SprocOutputs As SprocOutputs)


    Event StoredProcedureReturn(ByVal SprocReturn As Object)


    Event Print(ByVal Message As PrintMessage)


#End Region

#Region " Methods "


    ''' <summary>
    ''' Returns nothing itself, so the events above are the only members here that expose its
    ''' outputs or return value.
    ''' </summary>
    Sub Execute(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String)


    Function ExecuteForDataTable(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String) As DataTable


    Function ExecuteForDataSet(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String) As DataSet

#End Region

End Interface
