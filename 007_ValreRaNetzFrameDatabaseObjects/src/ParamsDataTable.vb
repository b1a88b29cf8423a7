' Turns the items of a Cortex section, each a string of five semicolon-separated fields
' (Name;Value;Type;Size;Direction), into rows of a DataTable. One LoadParams fills a table the
' caller supplies and skips malformed items. The other builds its own five-column table and stops
' at the first malformed item. Both read from the section's current cursor to EOC and pass each
' split string to PopRow, which maps the fields by position onto the named columns.
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Syztem.ObjectZ

<Serializable()> Public Class ParamsDataTable : Inherits ObjectZ

    ''' <summary>
    ''' Set only by the first LoadParams when it skips an item; it keeps the last such message and
    ''' nothing here resets it.
    ''' </summary>
    Public WarningMessage As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The caller's table must already have the columns Name, Value, Type, Size and Direction,
    ''' because PopRow writes to them by name.
    ''' </summary>
    Public Function LoadParams(ByRef SectionCortex As Memory.Cortex, ByVal aDataTable As DataTable) As DataTable
        Try
            Dim n As Memory.Neuron
            Dim lstrPs() As String
            Dim lobjDataRow As DataRow

            While Not SectionCortex.EOC
                n = SectionCortex.NextItem
                ' "@Id;5;Int;4;Input" splits into five fields and is loaded; a value that contains
                ' a semicolon gives six fields and the item is skipped.
                lstrPs = CStr(n.Ob).Split(";")
                If lstrPs.Length = 5 Then
                    lobjDataRow = aDataTable.NewRow
                    aDataTable.Rows.Add(PopRow(lstrPs, lobjDataRow))
                Else
                    WarningMessage = "Validation : the number or format of a parameter was incorrect and not loaded."
                End If
            End While
            Return aDataTable
        Catch Ex As Exception
            ' If RaiseException returns instead of throwing, control reaches End Function and the
            ' caller receives Nothing.
            RaiseException(Ex)
        End Try
    End Function

    Public Function LoadParams(ByRef SectionCortex As Memory.Cortex) As DataTable
        Try
            Dim lobjDataTable As New DataTable("ParamsDataTable")
            Dim lobjColumn As DataColumn
            Dim n As Memory.Neuron
            Dim lstrPs() As String
            Dim lobjDataRow As DataRow

            lobjColumn = New DataColumn()
            lobjColumn.DataType = System.Type.GetType("System.String")
            lobjColumn.ColumnName = "Name"
            lobjColumn.ReadOnly = False
            ' Because Name is unique, Rows.Add throws for a second item with the same name, and
            ' that ends the whole load through the Catch.
            lobjColumn.Unique = True
            lobjDataTable.Columns.Add(lobjColumn)

            lobjColumn = New DataColumn()
            lobjColumn.DataType = System.Type.GetType("System.String")
            lobjColumn.ColumnName = "Value"
            lobjColumn.ReadOnly = False
            lobjColumn.Unique = False
            lobjDataTable.Columns.Add(lobjColumn)

            lobjColumn = New DataColumn()
            lobjColumn.DataType = System.Type.GetType("System.String")
            lobjColumn.ColumnName = "Type"
            lobjColumn.ReadOnly = False
            lobjColumn.Unique = False
            lobjDataTable.Columns.Add(lobjColumn)

            lobjColumn = New DataColumn()
            lobjColumn.DataType = System.Type.GetType("System.Int32")
            lobjColumn.ColumnName = "Size"
            lobjColumn.ReadOnly = False
            lobjColumn.Unique = False
            lobjDataTable.Columns.Add(lobjColumn)

            lobjColumn = New DataColumn()
            lobjColumn.DataType = System.Type.GetType("System.String")
            lobjColumn.ColumnName = "Direction"
            lobjColumn.ReadOnly = False
            lobjColumn.Unique = False
            lobjDataTable.Columns.Add(lobjColumn)

            While Not SectionCortex.EOC
                n = SectionCortex.NextItem
                lstrPs = CStr(n.Ob).Split(";")

                If lstrPs.Length <> 5 Then
                    Throw New Exception("LoadParams : String array lstrPs has incorrect number of elements")
                End If

                lobjDataRow = lobjDataTable.NewRow
                lobjDataTable.Rows.Add(PopRow(lstrPs, lobjDataRow))
            End While
            Return lobjDataTable
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

    Private Function PopRow(ByVal Parameters As String(), ByVal aDataRow As DataRow) As DataRow
        Try
            aDataRow.Item("Name") = Parameters(0)
            aDataRow.Item("Value") = Parameters(1)
            aDataRow.Item("Type") = Parameters(2)
            ' CInt turns "4" into 4 and rounds fractional text; non-numeric text throws and goes
            ' to RaiseException.
            aDataRow.Item("Size") = CInt(Parameters(3))
            aDataRow.Item("Direction") = Parameters(4)
            Return aDataRow
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Function

End Class
