Imports System.IO
Imports System.Collections.Specialized
Imports System.Security.Cryptography

''' <summary>
''' A class for generating binary keyfiles for DES, RC2, 
''' Rijndael and TripleDES encryption algorithms.
''' </summary>
<Serializable()>
Public Module KeyFileGenerator

    Private ReadOnly mMessages As New StringCollection

    ''' <summary>
    ''' Gets the log messages created during the lifetime of the class.
    ''' </summary>
    ReadOnly Property Messages() As StringCollection
        Get
            Return mMessages
        End Get
    End Property

    ''' <summary>
    ''' Gets a string array of the legal key sizes for the specified algorithm.
    ''' </summary>
    ''' <param name="algorithmType">The encryption algorithm.</param>
    ''' <returns>String array containing the legal key sizes 
    ''' measured in bits for the algorithm.</returns>
    Public ReadOnly Property LegalKeySizes(ByVal algorithmType As AlgorithmType) As String()
        Get
            Dim algo As SymmetricAlgorithm = Nothing

            Try
                algo = SymmetricAlgorithm.Create(algorithmType.ToString)
                If algo IsNot Nothing Then
                    Dim ks As KeySizes
                    Dim sc As New StringCollection
                    For Each ks In algo.LegalKeySizes
                        If ks.SkipSize = 0 Then
                            If ks.MinSize = ks.MaxSize Then
                                sc.Add(ks.MinSize.ToString)
                            Else
                                sc.Add(ks.MinSize.ToString)
                                sc.Add(ks.MaxSize.ToString)
                            End If
                        Else
                            Dim value As Integer
                            For value = ks.MinSize To ks.MaxSize Step ks.SkipSize
                                sc.Add(value.ToString)
                            Next
                        End If
                    Next
                    Dim result(sc.Count - 1) As String
                    sc.CopyTo(result, 0)
                    Return result
                Else
                    Return Nothing
                End If
            Finally
                If algo IsNot Nothing Then
                    algo.Dispose()
                End If
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Creates a binary keyfile using the specified algorithm and key length. 
    ''' If an existing file of the specified name exists, it will be deleted first. 
    ''' </summary>
    ''' <param name="algorithmType">One of the Algorithm enumeration items.</param>
    ''' <param name="keyLength">A key length in bits.</param>
    ''' <param name="outputFileName">The name and path of the file to write to.</param>
    ''' <remarks>Throws an exception if keyfile already exists and cannot be deleted.
    ''' Throws an IOException if the new keyfile cannot be written.</remarks>
    Public Sub Create(ByVal algorithmType As AlgorithmType, ByVal keyLength As Short, ByVal outputFileName As String)
        Dim algo As SymmetricAlgorithm = Nothing
        Dim fs As FileStream = Nothing

        Try
            algo = SymmetricAlgorithm.Create(algorithmType.ToString)
            If File.Exists(outputFileName) Then
                File.Delete(outputFileName)
                mMessages.Add(algorithmType.ToString & " keyile : " & outputFileName & " has been replaced.")
            End If

            algo.KeySize = keyLength
            algo.GenerateKey()


            fs = New FileStream(outputFileName, FileMode.CreateNew)
            fs.Write(algo.Key, 0, algo.Key.Length)

            mMessages.Add(algorithmType.ToString & " keyfile written to " & outputFileName)

        Finally
            If algo IsNot Nothing Then
                algo.Dispose()
            End If
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
        End Try
    End Sub

End Module
