''' <summary>
''' The symmetric encryption algorithms supported for key generation.
''' </summary>
<Serializable()>
Public Enum AlgorithmType As Integer
    Null = 0
    Des = 1
    TripleDes = 2
    Rc2 = 3
    Rijndael = 4
End Enum
