Imports System
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Assembly

''' <summary>
''' None is the zero value, so a default DBConnectConfigReturn reports no error.
''' </summary>
<Serializable()> Public Enum ErrorType
    None
    NoWWDKeyFound
    NoWWDFileFound
    WWDHostNotAvailable
    ' The name that the admin client gives to a host that refuses its connection.
    WWDServerOffline = WWDHostNotAvailable
    ' The names that the data server (004) gives: a key with no settings file is a wrong key, an
    ' inactive one a wrong pin.
    NoError = None
    WrongIDKey = NoWWDFileFound
    WrongPin = NoWWDKeyFound
    WWDUnavailable = WWDHostNotAvailable
    ' The names that the admin desk and its controls give to a key that is not active and to a key
    ' with no settings file.
    NoWWDKey = NoWWDKeyFound
    WrongKey = NoWWDKeyFound
    NoINIFile = NoWWDFileFound
    InvalidKey = NoWWDFileFound
End Enum

<Serializable()> Public Structure DBConnectConfigReturn
    Public WWDKeyError As ErrorType
    Public DBConnectConfig As DBConnectConfig
End Structure
