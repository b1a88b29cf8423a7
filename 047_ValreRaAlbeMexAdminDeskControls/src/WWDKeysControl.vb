' Lets an admin manage a keyed collection of database connection configurations through a check
' list, a button bar and an add/find textbox. Setting WWDConnections hands the collection to
' CortexCheckList1 and ticks the entries whose config is enabled. Checking or unchecking an entry
' then flips Enabled on that entry's config and passes the config out through UpdateConnection.
' The New and Delete buttons change the collection directly and raise DBLogonReset. The add/find
' textbox raises AddWWDConnectionCheckServer or FindWWDConnectionCheckServer so a handler can fill
' the collection before the list is searched, and messages and exceptions from the child controls
' are routed through RaiseMessage and RaiseException.
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.AlbeMex.Connections
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls1

Public NotInheritable Class WWDKeysControl
    ''' <summary>
    ''' Listeners receive the config of the key the user just selected, checked, unchecked, added or
    ''' found; it can be Nothing when GetDBConnectConfig cannot resolve the key.
    ''' </summary>
    Public Event UpdateConnection(ByVal DBConnectConfig As DBConnectConfig)
    Public Event DBLogonReset()
    Public Event FindWWDConnectionCheckServer(ByVal WWDKey As String)
    Public Event AddWWDConnectionCheckServer(ByVal WWDKey As String)
    Public Event UpdateWWDConnections(ByVal WWDConnections As WWDConnections)


    Sub New()
        Me.InitializeComponent()
    End Sub


#Region " Properties and Methods "

#Region " WWDConnections "
    ''' <summary>
    ''' Collection shared by every handler below; most of them do nothing while it is Nothing.
    ''' </summary>
    Private mobjWWDConnections As WWDConnections
    Public Property WWDConnections() As WWDConnections
        Get
            Return mobjWWDConnections
        End Get
        Set(ByVal Value As WWDConnections)
            Try
                ' A Nothing value only resets the list, and the previously stored collection stays
                ' in mobjWWDConnections, so the handlers keep working on it.
                If Not Value Is Nothing Then
                    mobjWWDConnections = Value
                    ' The list must hold the collection before CheckKeys runs, because CheckKeys
                    ' ticks list items by key.
                    Me.CortexCheckList1.Cortex = mobjWWDConnections
                    CheckKeys()
                Else
                    Me.CortexCheckList1.Reset()
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try

        End Set
    End Property
#End Region

#Region " Reset "
    Friend Sub Reset()
        Try
            Me.CortexCheckList1.Reset()
            Me.AddFindTextbox1.Reset()

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region " CheckKeys "
    ' checks the keys that are enabled.
    Private Sub CheckKeys()
        Try
            If Not Me.mobjWWDConnections Is Nothing Then
                Dim strs As String()
                strs = mobjWWDConnections.KeyList
                Dim strz As String
                For Each strz In strs
                    Dim DBConnectConfig1 As DBConnectConfig = GetDBConnectConfig(strz)
                    ' Only enabled keys are ticked; disabled keys and keys whose config cannot be
                    ' read are left as the list shows them after the Cortex assignment.
                    If Not DBConnectConfig1 Is Nothing AndAlso DBConnectConfig1.Enabled Then
                        CortexCheckList1.Check(strz)
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " AddWWDConnection "
    ''' <summary>
    ''' Expects mobjWWDConnections to be set; the New button handler checks this before calling.
    ''' </summary>
    Private Sub AddWWDConnection(ByVal WWDKey As String)
        Try
            ' A duplicate key throws, and the throw is caught and reported below, so the
            ' collection is left unchanged.
            If Not mobjWWDConnections.KeyExists(WWDKey) Then
                ' The new config is tied to an ini file named after the key, e.g. key "abc" gives
                ' "abc.wwd.ini".
                Dim DBConnectConfig1 As DBConnectConfig = New DBConnectInitZFile(WWDKey & ".wwd.ini")

                mobjWWDConnections.Add(WWDKey, DBConnectConfig1)
            Else
                Throw New Exception("WWDKey already exists and cannot be added.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region " RemoveWWDConnection "
    Private Sub RemoveWWDConnection(ByVal WWDKey As String)
        Try
            mobjWWDConnections.Remove(WWDKey)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " NDCButtons New_Click Event "
    Private Sub NdcButtons1_New_Click() Handles NdcButtons1.New_Click
        Try
            If Not mobjWWDConnections Is Nothing Then
                Dim WWDKey As String
                ' A Guid string is 36 characters with hyphens, so a clash with an existing key is
                ' practically excluded, and AddWWDConnection would still reject one.
                WWDKey = System.Guid.NewGuid.ToString.Trim
                AddWWDConnection(WWDKey)
                ' Reassigning the Cortex after the collection changes makes the list show the new
                ' entry before Find looks for it.
                CortexCheckList1.Cortex = mobjWWDConnections
                CortexCheckList1.Find(WWDKey)
                ' DBLogonReset is raised after every change to the set of keys, here and in
                ' Delete.
                RaiseEvent DBLogonReset()
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region " NDCButtons Delete_Click Event "
    Private Sub NdcButtons1_Delete_Click() Handles NdcButtons1.Delete_Click
        Try
            If Not mobjWWDConnections Is Nothing Then
                Dim Key As String
                Key = CortexCheckList1.KeySelected
                ' In VB, comparing Nothing with "" is True, so an empty selection and no selection
                ' are both skipped.
                If Key <> "" Then
                    RemoveWWDConnection(Key)
                    CortexCheckList1.Cortex = mobjWWDConnections
                    RaiseEvent DBLogonReset()
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region " NDCButtons Copy_Click Event "
    Private Sub NdcButtons1_Copy_Click() Handles NdcButtons1.Copy_Click
        Try
            If Not CortexCheckList1.KeySelected Is Nothing Then
                System.Windows.Forms.Clipboard.SetDataObject(CortexCheckList1.KeySelected)
                RaiseMessage("AlbeMex Key copied to clipboard.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " CortexCheckList_ItemChecked "
    Private Sub CortexCheckList_ItemChecked(ByVal Key As String) Handles CortexCheckList1.ItemChecked

        Try
            If Not mobjWWDConnections Is Nothing Then
                ' DBConnectionEnable sets Enabled on the stored config and returns that same
                ' object, so listeners get the updated config.
                RaiseEvent UpdateConnection(DBConnectionEnable(Key))
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Sub

#End Region

#Region " CortexCheckList1_ItemUnchecked "
    Private Sub CortexCheckList1_ItemUnchecked(ByVal Key As String) Handles CortexCheckList1.ItemUnchecked
        Try
            If Not mobjWWDConnections Is Nothing Then
                RaiseEvent UpdateConnection(DBConnectionDisable(Key))
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region " DBConnectionEnable, DBConnectionDisable, GetDBConnectConfig "
    ''' <summary>
    ''' Returns Nothing when the collection is Nothing, because the function falls through without a
    ''' Return. It also returns Nothing when the key is missing, because the thrown exception is
    ''' caught here.
    ''' </summary>
    Private Function DBConnectionEnable(ByVal WWDKey As String) As DBConnectConfig
        Try
            If Not mobjWWDConnections Is Nothing Then
                If mobjWWDConnections.KeyExists(WWDKey) Then
                    Dim DBConnectConfig As DBConnectConfig
                    DBConnectConfig = GetDBConnectConfig(WWDKey)
                    DBConnectConfig.Enabled = True
                    Return DBConnectConfig
                Else
                    Throw New Exception("Key in mobjWWDConnections does not exist.")
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    Private Function DBConnectionDisable(ByVal WWDKey As String) As DBConnectConfig
        Try
            If Not mobjWWDConnections Is Nothing Then
                If mobjWWDConnections.KeyExists(WWDKey) Then
                    Dim DBConnectConfig As DBConnectConfig
                    DBConnectConfig = GetDBConnectConfig(WWDKey)
                    DBConnectConfig.Enabled = False
                    Return DBConnectConfig
                Else
                    Throw New Exception("Key in mobjWWDConnections does not exist.")
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Maps the lookup result to a config or Nothing. None gives the config, and WrongKey and
    ''' InvalidKey are reported with the same message and give Nothing. Any other ErrorType throws,
    ''' is caught, and the function ends without a Return, so it also yields Nothing.
    ''' </summary>
    Private Function GetDBConnectConfig(ByVal WWDKey As String) As DBConnectConfig
        Try
            Dim DBConnectConfigReturn As DBConnectConfigReturn
            DBConnectConfigReturn = mobjWWDConnections.DBConnectConfig(WWDKey)
            If DBConnectConfigReturn.WWDKeyError = ValreRa.AlbeMex.Connections.ErrorType.None Then
                Return DBConnectConfigReturn.DBConnectConfig

            ElseIf DBConnectConfigReturn.WWDKeyError = ValreRa.AlbeMex.Connections.ErrorType.WrongKey Then
                RaiseException("WWD Key : " & WWDKey & " is a wrong key.")
                Return Nothing

            ElseIf DBConnectConfigReturn.WWDKeyError = ValreRa.AlbeMex.Connections.ErrorType.InvalidKey Then
                RaiseException("WWD Key : " & WWDKey & " is a wrong key.")
                Return Nothing

            Else
                Throw New Exception("GetDBConnectConfig - WWDKeyError")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try

    End Function

#End Region

#Region " CortexCheckList_UpArrowPressed, CortexCheckList1_DownArrowPressed, CortexCheckList1_LeftClicked "
    ''' <summary>
    ''' These key-navigation handlers have no Try and pass on whatever GetDBConnectConfig returns,
    ''' including Nothing for a bad key.
    ''' </summary>
    Private Sub CortexCheckList1_UpArrowPressed(ByVal Key As String) Handles CortexCheckList1.UpArrowPressed
        RaiseEvent UpdateConnection(GetDBConnectConfig(Key))
    End Sub

    Private Sub CortexCheckList1_DownArrowPressed(ByVal Key As String) Handles CortexCheckList1.DownArrowPressed
        RaiseEvent UpdateConnection(GetDBConnectConfig(Key))
    End Sub

    Private Sub CortexCheckList1_LeftClicked(ByVal Key As String) Handles CortexCheckList1.LeftClicked
        RaiseEvent UpdateConnection(GetDBConnectConfig(Key))
    End Sub

#End Region

#Region " AddFindTextbox1_Add_Click, FindKey "
    ''' <summary>
    ''' The list is searched first, so a key already present is only reselected and forwarded, never
    ''' added twice.
    ''' </summary>
    Private Sub AddFindTextbox1_Add_Click(ByVal WWDKey As String) Handles AddFindTextbox1.Add_Click
        Try
            If Not CortexCheckList1.Find(WWDKey) Then
                ' RaiseEvent runs the handlers synchronously, so the second Find sees whatever a
                ' handler added to the collection. With no handler attached, nothing changes and
                ' the key is reported as not added.
                RaiseEvent AddWWDConnectionCheckServer(WWDKey)
                If CortexCheckList1.Find(WWDKey) Then
                    RaiseMessage("AlbeMex Key added.")
                    RaiseEvent UpdateConnection(GetDBConnectConfig(WWDKey))
                Else
                    RaiseMessage("AlbeMex Key not added.")
                End If
            Else
                RaiseMessage("AlbeMex Key already exists.")
                ' An existing key is still forwarded, so listeners show its config just as they
                ' would after a successful add.
                RaiseEvent UpdateConnection(GetDBConnectConfig(WWDKey))
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub FindKey(ByVal WWDKey As String) Handles AddFindTextbox1.Find_Click
        Try
            ' Unlike Add, the server check always runs before the search, so Find succeeds for a
            ' key that the handler loads into the collection.
            RaiseEvent FindWWDConnectionCheckServer(WWDKey)
            If CortexCheckList1.Find(WWDKey) Then
                RaiseMessage("AlbeMex Key found.")
                RaiseEvent UpdateConnection(GetDBConnectConfig(WWDKey))
            Else
                RaiseMessage("AlbeMex Key not found.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#End Region

#Region " Events "

    ''' <summary>
    ''' The child-control event handlers below forward each message or exception through this
    ''' control's own RaiseException and RaiseMessage, so a host listens to one source.
    ''' </summary>
    Private Sub AddFindTextbox1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles AddFindTextbox1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub AddFindTextbox1_Message(ByVal What As String) Handles AddFindTextbox1.Message
        RaiseMessage(What)
    End Sub

    Private Sub CortexCheckList1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles CortexCheckList1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub CortexCheckList1_Message(ByVal What As String) Handles CortexCheckList1.Message
        RaiseMessage(What)
    End Sub

    Private Sub NdcButtons1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles NdcButtons1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub


    Private Sub NdcButtons1_Message(ByVal What As String) Handles NdcButtons1.Message
        RaiseMessage(What)
    End Sub

    ''' <summary>
    ''' NdcButtons1 also reports whole exception objects, which are passed on unchanged.
    ''' </summary>
    Private Sub NdcButtons1_Exception(ByVal Ex As System.Exception) Handles NdcButtons1.Exception
        RaiseException(Ex)
    End Sub

#End Region

End Class
