Imports System.Data
''' <summary> DataTables in list. </summary>
''' <remarks> Versions 1.0.1 </remarks>
Public Class DataTables
    Inherits List(Of DataTable)
End Class
