' Holds database connection settings, each read from a "<key>.wwd.ini" file and kept in the
' inherited Cortex store under its WWD key. The constructor loads the keys listed under
' "ActiveWWDConnections" in the given state, and drops from that list any key whose file is gone.
' Later lookups are served from memory first; on a miss they read the file, and they check the
' active list unless OverActive is set. The walk-based methods (password encrypt and decrypt,
' WriteToDisk, Debug) each call GoTop and then take items until EOC, so they share one cursor.
' WriteToDisk rewrites the active list to the stored keys, and those are the keys the next
' constructor loads.
Imports System.IO
Imports System
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Assembly

''' <summary>
''' Null comes first and so has the value zero, which means a DataMode that is never assigned reads
''' as Null.
''' </summary>
<Serializable()> Public Enum DataMode
    Null
    Read_Write
    Read_Only
    ' The names that the server (031) gives: connections kept here may be written, those that
    ' come by WWD key are read-only.
    Local = Read_Write
    WWDKey = Read_Only
End Enum

''' <summary>
''' Each entry's key is a WWD key and its Ob is the DBConnectConfig for that key; every method below
''' relies on that pairing.
''' </summary>
<Serializable()> Public Class WWDConnections
    Inherits Cortex

#Region " Private Variables "
    Private mbooUpdateToDisk As Boolean

    ''' <summary>
    ''' Starts as Read_Write, the value the server calls Local; it is only read and set through the
    ''' DataMode property.
    ''' </summary>
    Private menuDataMode As DataMode = DataMode.Read_Write

    ''' <summary>
    ''' This is the state object given to the constructor. It is cast to Extended wherever the
    ''' active list is read, trimmed or rewritten, so file lookups and WriteToDisk depend on it.
    ''' </summary>
    Private mobjState As NetzFrame.Data.HardDrive.State

#End Region

#Region " Constructors "
    ''' <summary>
    ''' CallerAssemblyLocation is joined straight onto the key, so it needs a trailing separator:
    ''' "bin\" with key "K1" gives "bin\K1.wwd.ini".
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String, ByVal State As NetzFrame.Data.HardDrive.State)
        Try
            mobjState = State
            ' ElementList returns the keys in the ActiveWWDConnections section; if it returns
            ' Nothing, the constructor leaves the collection empty.
            Dim strActiveWWDConnections() As String = CType( _
            State, NetzFrame.Data.HardDrive.Extended).ElementList("ActiveWWDConnections")
            If strActiveWWDConnections Is Nothing = False Then
                Dim strActiveWWDConnection As String
                Dim strFileName As String
                For Each strActiveWWDConnection In strActiveWWDConnections
                    If strActiveWWDConnection <> "" Then
                        strFileName = String.Concat(CallerAssemblyLocation, strActiveWWDConnection, ".wwd.ini")
                        If File.Exists(strFileName) = True Then
                            Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
                            ' The config is opened for reading and stored under its key, so later
                            ' lookups find it in memory without touching the file.
                            objDBConnectConfig = New NetzFrame.Data.HardDrive.DBConnectInitZFile(strFileName)
                            objDBConnectConfig.Open(NetzFrame.Data.HardDrive.FileOpenMode.Read)
                            Me.Add(strActiveWWDConnection, objDBConnectConfig)
                        Else
                            ' A listed key with no file is removed from the state, which keeps the
                            ' active list limited to keys that have files. The array being looped
                            ' over was fetched earlier, so the loop continues.
                            CType(State, NetzFrame.Data.HardDrive.Extended).Delete("ActiveWWDConnections", strActiveWWDConnection)
                        End If
                    End If
                Next
            End If
        Catch excError As Exception
            ' Any failure is passed to the inherited RaiseException, and configs added before the
            ' failure stay in the store.
            RaiseException(excError)
        End Try
    End Sub
#End Region

#Region " Properities "
    Public Property DataMode() As DataMode
        Get
            Return menuDataMode
        End Get
        Set(ByVal Value As DataMode)
            menuDataMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Memory comes first, then the file. For example, a stored "K1" gives None with its config; an
    ''' unstored but listed "K1" with a file is loaded and stored; an unlisted one gives
    ''' NoWWDKeyFound; one with no file gives NoWWDFileFound. An empty key returns the structure's
    ''' default, which is None with a config of Nothing.
    ''' </summary>
    Default ReadOnly Property DBConnectConfig(ByVal WWDKey As String, Optional ByVal OverActive As Boolean = False) As DBConnectConfigReturn
        Get
            Try
                If WWDKey <> "" Then
                    If MyBase.ObExists(WWDKey) = True Then
                        Dim eDBConnectConfigReturn As DBConnectConfigReturn
                        eDBConnectConfigReturn.DBConnectConfig = MyBase.Item(WWDKey).Ob
                        eDBConnectConfigReturn.WWDKeyError = ErrorType.None
                        Return eDBConnectConfigReturn
                    Else
                        Return GetDBConnectConfigFromFile(WWDKey, OverActive)
                    End If
                End If
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The path comes from NetzFrame.Assembly.Local.Location, not from the location passed to the
    ''' constructor. The file check runs before the active-list check, so a listed key with no file
    ''' still gives NoWWDFileFound.
    ''' </summary>
    Private Function GetDBConnectConfigFromFile(ByVal WWDKey As String, Optional ByVal OverActive As Boolean = False) As DBConnectConfigReturn
        Try
            If WWDKey <> "" Then
                Dim strDir As String = NetzFrame.Assembly.Local.Location
                Dim strWWDConnectionFileName As String = String.Concat(strDir, WWDKey, ".wwd.ini")
                If File.Exists(strWWDConnectionFileName) = True Then
                    Dim booWWDConnectionActive As Boolean
                    Dim strActiveWWDConnection() As String
                    Dim strWWDashActiveWWDConnection As String

                    ' With OverActive set, the list is never read, and booWWDConnectionActive
                    ' stays False.
                    If OverActive = False Then
                        strActiveWWDConnection = CType(mobjState, NetzFrame.Data.HardDrive.Extended).ElementList("ActiveWWDConnections")
                        ' This is a linear scan that stops at the first entry equal to the key.
                        For Each strWWDashActiveWWDConnection In strActiveWWDConnection
                            If strWWDashActiveWWDConnection = WWDKey Then
                                booWWDConnectionActive = True
                                Exit For
                            End If
                        Next
                    End If

                    If booWWDConnectionActive = True Or OverActive = True Then
                        Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
                        objDBConnectConfig = New NetzFrame.Data.HardDrive.DBConnectInitZFile(String.Concat(strDir, WWDKey, ".wwd.ini"))
                        objDBConnectConfig.Open(NetzFrame.Data.HardDrive.FileOpenMode.Read)
                        ' Storing the loaded config means the next lookup of this key is answered
                        ' from memory, and the active list is not checked again.
                        MyBase.Add(WWDKey, objDBConnectConfig)
                        Dim eDBConnectConfigReturn As DBConnectConfigReturn
                        eDBConnectConfigReturn.DBConnectConfig = objDBConnectConfig
                        eDBConnectConfigReturn.WWDKeyError = ErrorType.None
                        Return eDBConnectConfigReturn
                    Else
                        Dim eDBConnectConfigReturn As DBConnectConfigReturn
                        eDBConnectConfigReturn.DBConnectConfig = Nothing
                        ' The file exists, but the key is not on the active list and OverActive
                        ' was not set.
                        eDBConnectConfigReturn.WWDKeyError = ErrorType.NoWWDKeyFound
                        Return eDBConnectConfigReturn
                    End If
                Else
                    Dim eDBConnectConfigReturn As DBConnectConfigReturn
                    eDBConnectConfigReturn.DBConnectConfig = Nothing
                    eDBConnectConfigReturn.WWDKeyError = ErrorType.NoWWDFileFound
                    Return eDBConnectConfigReturn
                End If
            End If
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Function
#End Region

#Region " Next Properities "
    ''' <summary>
    ''' Each read takes a fresh NextItem and moves the shared cursor on. Reading NextWWDKey and then
    ''' this property therefore gives the key of one entry and the config of the next.
    ''' </summary>
    Public ReadOnly Property NextDBConnectConfig() As NetzFrame.Data.HardDrive.DBConnectConfig
        Get
            Try
                Return MyBase.NextItem.Ob
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' This moves the same cursor as NextDBConnectConfig, so only one of the two should be read per
    ''' entry; Debug takes one NextItem and uses both its Key and its Ob.
    ''' </summary>
    Public ReadOnly Property NextWWDKey() As String
        Get
            Try
                Return MyBase.NextItem.Key
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property
#End Region

#Region " Get Methods "
    ''' <summary>
    ''' This getter and the ones after it read only entries that are already stored. A key reaches
    ''' memory through the constructor, the default property or Add. An empty key returns Nothing.
    ''' </summary>
    ReadOnly Property Server(ByVal WWDKey As String) As String
        Get
            Try
                If WWDKey <> "" Then
                    Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
                    objDBConnectConfig = MyBase.Item(WWDKey).Ob
                    Return objDBConnectConfig.Server
                End If
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property

    ReadOnly Property Database(ByVal WWDKey As String) As String
        Get
            Try
                If WWDKey <> "" Then
                    Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
                    objDBConnectConfig = MyBase.Item(WWDKey).Ob
                    Return objDBConnectConfig.Database
                End If
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property

    ReadOnly Property UserName(ByVal WWDKey As String) As String
        Get
            Try
                If WWDKey <> "" Then
                    Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
                    objDBConnectConfig = MyBase.Item(WWDKey).Ob
                    Return objDBConnectConfig.UserName
                End If
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' This returns the password as the config holds it at the time, which depends on whether
    ''' EnCryptPasswordsInMemory or DeCryptPasswordsInMemory ran last.
    ''' </summary>
    ReadOnly Property Password(ByVal WWDKey As String) As String
        Get
            Try
                If WWDKey <> "" Then
                    Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
                    objDBConnectConfig = MyBase.Item(WWDKey).Ob
                    Return objDBConnectConfig.Password
                End If
            Catch excError As Exception
                RaiseException(excError)
            End Try
        End Get
    End Property
#End Region

#Region " Add Methods "
    ''' <summary>
    ''' The key is loaded from its file whether or not it is on the active list, and the result is
    ''' discarded. A key that is already stored is returned from memory and not reloaded. The next
    ''' WriteToDisk adds the key to the active list.
    ''' </summary>
    Public Overloads Sub Add(ByVal WWDKey As String)
        Try
            If WWDKey <> "" Then
                ' Looking the key up past the active list reads its settings file and keeps the
                ' config in this collection.
                Dim eDBConnectConfigReturn As DBConnectConfigReturn = Me.DBConnectConfig(WWDKey, True)
            End If
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Sub

    ''' <summary>
    ''' The config exists only in memory until WriteToDisk. Its file name is the key plus
    ''' ".wwd.ini", with no directory; WriteToDisk passes the assembly location to the config's own
    ''' WriteToDisk.
    ''' </summary>
    Public Overloads Sub Add(ByVal WWDKey As String, ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String)
        Try
            If WWDKey <> "" Then
                ' Open is not called on this config, unlike the configs loaded from files.
                Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig = New NetzFrame.Data.HardDrive.DBConnectInitZFile(WWDKey & ".wwd.ini")
                objDBConnectConfig.Server = Server
                objDBConnectConfig.Database = Database
                objDBConnectConfig.UserName = UserName
                objDBConnectConfig.Password = Password
                MyBase.Add(WWDKey, objDBConnectConfig)
            End If
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Sub
#End Region

#Region " Encryption Methods "
    ''' <summary>
    ''' This walks every entry from the top and leaves the shared cursor at the end.
    ''' </summary>
    Public Sub DeCryptPasswordsInMemory()
        Try
            GoTop()
            Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
            Do Until EOC = True
                objDBConnectConfig = Me.NextDBConnectConfig
                objDBConnectConfig.DeCryptPasswordInMemory()
            Loop
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Sub

    ''' <summary>
    ''' This walks every entry from the top and leaves the shared cursor at the end.
    ''' </summary>
    Public Sub EnCryptPasswordsInMemory()
        Try
            GoTop()
            Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
            Do Until EOC = True
                objDBConnectConfig = Me.NextDBConnectConfig
                objDBConnectConfig.EnCryptPasswordInMemory()
            Loop
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Sub
#End Region

#Region " Write Methods "
    ''' <summary>
    ''' The configs are written first, and the first failed write throws. A failure therefore stops
    ''' the method before the active list in the state is touched.
    ''' </summary>
    Public Sub WriteToDisk()
        Try
            GoTop()
            Dim strLocation As String = NetzFrame.Assembly.Local.Location()
            Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig
            Do Until EOC = True
                objDBConnectConfig = Me.NextDBConnectConfig
                ' A config with an empty Server is not written, but its key is still put on the
                ' active list below.
                If objDBConnectConfig.Server <> "" Then
                    If objDBConnectConfig.WriteToDisk(strLocation) = False Then
                        Throw New Exception("DBConnectConfig failed to write.")
                    End If
                End If
            Loop
            ' The whole section is cleared and then rebuilt from KeyList, so keys that are no
            ' longer stored drop out. For example, stored K1 and K2 leave the section holding K1=*
            ' and K2=*.
            CType(mobjState, NetzFrame.Data.HardDrive.Extended).Delete("ActiveWWDConnections")
            Dim strKeys() As String = Me.KeyList
            Dim strKey As String
            For Each strKey In strKeys
                If strKey <> "" Then
                    mobjState.Str("ActiveWWDConnections", strKey) = "*"
                End If
            Next
            ' The state is saved to the same location as the config files, and the next
            ' constructor reads its list from that state.
            CType(mobjState, NetzFrame.Data.HardDrive.Extended).WriteToDisk(strLocation)
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Sub
#End Region

#Region " Debug "
    ''' <summary>
    ''' This prints each entry's key, server, database and user name to the debug output, with the
    ''' password masked.
    ''' </summary>
    Public Sub Debug(ByVal Tag As String)
        Try
            Diagnostics.Debug.Write("++++++++++++++++++++++++++++++++++++++++++++++" & vbCrLf)
            Diagnostics.Debug.Write(Tag & vbCrLf)
            ' With no entries, the method returns before GoTop, so the cursor is left where it
            ' was.
            If Me.Count = 0 Then
                Diagnostics.Debug.Write("Zero Connections Available." & vbCrLf)
                Diagnostics.Debug.Write("++++++++++++++++++++++++++++++++++++++++++++++" & vbCrLf)
                Exit Sub
            End If

            Me.GoTop()

            Dim objNeuron As NetzFrame.Data.Memory.Neuron
            Dim objDBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig

            Do Until EOC = True
                Diagnostics.Debug.Write("------------------------------------------" & vbCrLf)
                objNeuron = Me.NextItem
                Diagnostics.Debug.Write("Key : " & objNeuron.Key & vbCrLf)
                objDBConnectConfig = objNeuron.Ob
                Diagnostics.Debug.Write("Server : " & objDBConnectConfig.Server & vbCrLf)
                Diagnostics.Debug.Write("Database : " & objDBConnectConfig.Database & vbCrLf)
                Diagnostics.Debug.Write("UserName : " & objDBConnectConfig.UserName & vbCrLf)
                Diagnostics.Debug.Write("Password : ********" & vbCrLf)
                Diagnostics.Debug.Write("------------------------------------------" & vbCrLf)
            Loop
            Diagnostics.Debug.Write("++++++++++++++++++++++++++++++++++++++++++++++" & vbCrLf)
        Catch excError As Exception
            RaiseException(excError)
        End Try
    End Sub
#End Region

End Class
