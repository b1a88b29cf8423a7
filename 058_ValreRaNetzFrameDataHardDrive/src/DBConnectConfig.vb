' Declares a contract for database connection settings (file or path name, server, database,
' credentials, enabled flag, product and provider types), with members to open them in a file
' mode, encrypt or decrypt the password in memory, and save them.
#Region "Imports"
Imports System.Xml.Serialization

Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Security
#End Region

Namespace ValreRa.NetzFrame.Data.HardDrive
    Public Interface DBConnectConfig

#Region "     Properties"

        Property FileOrPathFileName() As String
        Property Server() As String
        Property [Database]() As String
        Property UserName() As String
        Property Password() As String
        Property Enabled() As Boolean
        Property DatabaseProduct_Type() As DatabaseProductType
        Property DataProvider_Type() As DataProviderType
        Property DatabaseProduct_Description() As String

#End Region

#Region "     Methods"
        Overloads Sub Open(ByVal aFileOpenMode As FileOpenMode)
        Overloads Sub DeCryptPasswordInMemory()
        Overloads Sub EnCryptPasswordInMemory()
        Overloads Function WriteToDisk() As Boolean
        ''' <summary>
        ''' Takes an explicit target path, while the parameterless overload above leaves the
        ''' destination to the implementer.
        ''' </summary>
        Overloads Function WriteToDisk(ByVal PathFileName As String) As Boolean
        Overloads Function DataNotBlank() As Boolean
#End Region

    End Interface
End Namespace
