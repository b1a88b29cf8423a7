Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Security.Cryptography


''' <summary>
''' A class encapsulating the algorithms and key generator used for encryption and decryption.
''' </summary>
<Serializable()> _
Public Module AlgorithmForText


#Region " Class Member Declarations "
    Private ReadOnly mIv() As Byte = {&H12, &H34, &H56, _
    &H78, &H90, &HAB, _
    &HCD, &HEF}

#End Region

#Region " Public Methods"

    ''' <summary>
    ''' Decrypt the specified string using the specified key.
    ''' </summary>
    ''' <param name="theText">The text to decrypt.</param>
    ''' <param name="privateKey">The pass phrase used to decrypt. must be 8 characters </param>
    ''' <returns>Decrypted string.</returns>
    ''' <remarks>Returns empty string if no string is passed in theText.</remarks>
    Public Function Decrypt(ByVal theText As String, Optional ByVal privateKey As String = Nothing) As String


        Dim ms As MemoryStream = Nothing
        Dim cs As CryptoStream = Nothing
        'Use the default DES algorithm
        Dim des As DESCryptoServiceProvider = Nothing


        Try
            If theText Is Nothing OrElse theText = "" Then
                Return String.Empty
            End If

            Dim inputBytes(theText.Length) As Byte
            If privateKey Is Nothing Or privateKey = "" Then
                privateKey = AssemblyPublicKeyToken
            End If


            Dim key() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(Strings.Left(privateKey, 8))

            'Create new instance of DES algorithm
            des = New DESCryptoServiceProvider
            'Convert string to byte array
            inputBytes = Convert.FromBase64String(theText)
            'Create memory stream instance to store decrypted data
            ms = New MemoryStream
            'Create crypto stream for writing to the memory stream
            cs = New CryptoStream(ms, des.CreateDecryptor(key, mIv), CryptoStreamMode.Write)

            'Write data to memory stream
            cs.Write(inputBytes, 0, inputBytes.Length)

            cs.FlushFinalBlock()

            'Return the decrypted string
            Return Encoding.UTF8.GetString(ms.ToArray)
        Finally
            If ms IsNot Nothing Then ms.Dispose()
            If cs IsNot Nothing Then cs.Dispose()
            If des IsNot Nothing Then des.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' get the assembly  PublicKeyToken string only
    ''' </summary>
    Private ReadOnly Property AssemblyPublicKeyToken() As String
        Get
            Dim ar As String = [Assembly].GetExecutingAssembly().FullName
            Dim p As String = ar.Split(Char.Parse(","))(3).Trim
            Return p.Split(Char.Parse("="))(1)
        End Get
    End Property

    ''' <summary>
    ''' Encrypt the specified string using the specified key.
    ''' </summary>
    ''' <param name="theText">The text to encrypt.</param>
    ''' <param name="privateKey">The pass phrase used to encrypt. must be 8 characters </param>
    ''' <returns>Encrypted string.</returns>
    ''' <remarks>Returns empty string if no string is passed in theText.</remarks>

    Public Function Encrypt(ByVal theText As String, Optional ByVal privateKey As String = Nothing) As String


        Dim ms As MemoryStream = Nothing
        Dim cs As CryptoStream = Nothing
        Dim des As DESCryptoServiceProvider = Nothing

        Try
            If theText Is Nothing OrElse theText = "" Then
                Return String.Empty
            End If

            Dim inputBytes() As Byte

            If privateKey Is Nothing Or privateKey = "" Then
                privateKey = AssemblyPublicKeyToken
            End If


            Dim key() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(Strings.Left(privateKey, 8))

            'Create new instance of DES algorithm
            des = New DESCryptoServiceProvider
            'Convert string to byte array
            inputBytes = UTF8Encoding.UTF8.GetBytes(theText)
            'Create memory stream instance to store encrypted data
            ms = New MemoryStream()
            'Create crypto stream for writing to the memory stream
            cs = New CryptoStream(ms, des.CreateEncryptor(key, mIv), CryptoStreamMode.Write)

            'Write data to memory stream
            cs.Write(inputBytes, 0, inputBytes.Length)

            cs.FlushFinalBlock()

            'Convert byte array to string
            Return Convert.ToBase64String(ms.ToArray)

        Finally
            If ms IsNot Nothing Then ms.Dispose()
            If cs IsNot Nothing Then cs.Dispose()
            If des IsNot Nothing Then des.Dispose()
        End Try

    End Function

#End Region

End Module
