Imports ValreRa.NetzFrame.Syztem
''' <summary> List of SqlServerStoredProcedure's.</summary>
''' <remarks> Versions 1.0.1 </remarks>
<Serializable()> Public Class SqlServerStoredProcedures
    Inherits List(Of ISqlServerStoredProcedure)
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Sub New()
    End Sub
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Sub New(ByVal copy As SqlServerStoredProcedures)
        Me.AddRange(C.Lone(Of SqlServerStoredProcedures)(copy))
    End Sub
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Sub New(ByVal copy As ISqlServerStoredProcedure)
        Me.Add(C.Lone(Of ISqlServerStoredProcedure)(copy))
    End Sub
    ''' <summary> Set Values </summary>
    ''' <param name="key">Param Key.</param>
    ''' <param name="value">Int32 Value.</param>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Sub Values(ByVal key As String, ByVal value As Integer)
        For Each sproc As ISqlServerStoredProcedure In Me
            ' Every procedure in the list must have a parameter named key. An empty list sets
            ' nothing.
            sproc.Parameters(key).Value = value
        Next
    End Sub
    ''' <summary> Set Values </summary>
    ''' <param name="key">Param Key.</param>
    ''' <param name="value">Int32 ArrayDataTypes.</param>
    ''' <remarks> Versions 1.0.1 </remarks>
    Public Sub Values(ByVal key As String, ByVal value() As Integer)
        ' Values are paired by position, so value(i) goes to the i-th procedure. With 3 procedures
        ' and 2 values, an AppException is thrown before any procedure is changed.
        If Me.Count < value.Length Then Throw New Exceptions.AppException("Values(Key As String, Value As Integer()) count less than length error.")
        If Me.Count > value.Length Then Throw New Exceptions.AppException("Values(Key As String, Value As Integer()) count greater than length error.")
        Dim i As Integer = 0
        For Each sproc As ISqlServerStoredProcedure In Me
            sproc.Parameters(key).Value = value(i)
            i += 1
        Next
    End Sub
End Class
