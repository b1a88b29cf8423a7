Imports System.Data
''' <summary> DataSets in list. </summary>
''' <remarks> Versions 1.0.1 </remarks>
Public Class DataSets
    Inherits List(Of DataSet)
End Class
