
''' <summary>
''' Description of ISqlServerParams.
''' </summary>
Public Interface ISqlServerParams
	Sub GoTop()
	ReadOnly Property Eoc() As Boolean
	Sub [Add](name As String, val As Object, sqlDbType As SqlDbType, size As Integer, parameterDirection As ParameterDirection)
	''' <summary>
	''' Default property, so callers can write params("name") to get a parameter by its key string.
	''' </summary>
	Default ReadOnly Property Value(key As String) As SqlServerSprocParam

	Sub Clear()
	ReadOnly Property Count() As Integer

	''' <summary>
	''' ByRef lets an implementation reassign the caller's variable, not only read it.
	''' </summary>
	Sub Merge(ByRef params As ISqlServerParams)


	ReadOnly Property KeyList As IEnumerable(Of String)
	ReadOnly Property KeyListOrdered As String()


End Interface
