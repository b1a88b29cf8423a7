' Declares synchronous execution of query text paired with a WWDKey string, with one method for
' each result shape: none, data table, data set, rows affected, scalar value or identity.
Option Explicit On 
Option Strict On

Imports System.Data

Public Interface QueryProxy

#Region " Methods "


    Sub Execute(ByVal Query As String, ByVal WWDKey As String)


    Function ExecuteForDataTable(ByVal Query As String, ByVal WWDKey As String) As DataTable


    Function ExecuteForDataSet(ByVal Query As String, ByVal WWDKey As String) As DataSet


    Function ExecuteForRowsAffected(ByVal Query As String, ByVal WWDKey As String) As Integer


    Function ExecuteForScalarValue(ByVal Query As String, ByVal WWDKey As String) As Object


    Function ExecuteForIdentity(ByVal Query As String, ByVal WWDKey As String) As Integer


#End Region

End Interface
