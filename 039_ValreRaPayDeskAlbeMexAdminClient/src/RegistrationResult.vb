''' <summary>
''' Holds the registration key and the server-issued key from Register.
''' </summary>
Public Structure RegistrationResult
  Public RegKey As String
  Public PKey As String
End Structure
