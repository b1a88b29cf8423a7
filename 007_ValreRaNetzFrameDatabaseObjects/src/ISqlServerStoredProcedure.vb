
''' <summary>
''' Description of ISqlServerStoredProcedure.
''' </summary>
Public Interface ISqlServerStoredProcedure
    
	ReadOnly Property Name() As String
	''' <summary>
	''' Settable, so the procedure's whole parameter collection can be replaced, not only filled.
	''' </summary>
	Property Parameters() As ISqlServerParams
	ReadOnly Property NextParameter() As SqlServerSprocParam
	Property Tag() As Object
       
	Sub Debug(writeToFile As Boolean)

End Interface
