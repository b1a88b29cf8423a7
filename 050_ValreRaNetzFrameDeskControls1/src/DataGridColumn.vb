''' <summary>
''' Describes one grid column by its name, value type and default value.
''' </summary>
Public Structure DataGridColumn
    Dim Name As String
    Dim Type As Type
    Dim DefaultValue As Object

End Structure
