' Collects column definitions, each a name, type and default value added through Add, in a Cortex
' list set to Forward sort; DataZGrid.AddColumns reads them back to build its table.
Imports ValreRa.NetzFrame.Data.Memory

Public Class DataGridColumns
    Inherits ValreRa.NetzFrame.Data.Memory.Cortex

    Public Sub New()
        Try
            Me.Sort = Cortex.SortType.Forward

        Catch ex As Exception

            RaiseException(ex)
        End Try
    End Sub

    Public Shadows Sub Add(ByVal Name As String, ByVal Type As System.Type, ByVal DefaultValue As Object)
        Try

            Dim Column As DataGridColumn
            Column.Name = Name
            Column.Type = Type
            Column.DefaultValue = DefaultValue

            MyBase.Add(Column)

        Catch ex As Exception

            RaiseException(ex)
        End Try
    End Sub


End Class
