' Combines a key-list child control (WwdKeysControl1) with a database logon child control
' (DbLogonWithDBType1) into one user control, linking the two and passing their events to the
' host. A connection config chosen in the key list is loaded into the logon control, and the key
' list can ask for the logon control to be reset. The WWDConnections property must be set to give
' the collection to the key list. Every handler runs inside Try/Catch and sends failures to
' RaiseException, so errors from either child or from the relaying itself never escape to the
' caller.
Option Explicit On
Option Strict On

Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.AlbeMex.Connections
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.HardDrive

Public NotInheritable Class WWDConnectionsControl

	''' <summary>
	''' If InitializeComponent throws, the error goes to RaiseException and the constructor still
	''' returns normally.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
	End Sub

    ''' <summary>
    ''' Holds the collection last given to the WWDConnections property; the key list receives the
    ''' same object.
    ''' </summary>
    Private mobjWWDConnections As WWDConnections

    ''' <summary>
    ''' Passes the child's config and MessageWrapper objects unchanged to subscribers of this
    ''' control's TestButton_Click event.
    ''' </summary>
    Private Sub DbLogonWithDBType1_TestButton_Click(ByVal DBConnectConfig As ValreRa.NetzFrame.Data.HardDrive.DBConnectConfig, ByVal MessageWrapper As BooleanMessageWrapper) Handles DbLogonWithDBType1.TestButton_Click
        Try
            RaiseEvent TestButton_Click(DBConnectConfig, MessageWrapper)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Write-only. The value is stored first and then given to the key list, so if the key list's
    ''' setter throws, this field already holds the new value.
    ''' </summary>
    Public WriteOnly Property WWDConnections() As WWDConnections
        Set(ByVal Value As WWDConnections)
            Try
                mobjWWDConnections = Value
                WwdKeysControl1.WWDConnections = Value
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Set
    End Property

    Private Sub WwdKeysControl1_UpdateConnection(ByVal DBConnectConfig As NetzFrame.Data.HardDrive.DBConnectConfig) Handles WwdKeysControl1.UpdateConnection
        Try
            ' A Nothing config is ignored, so the logon control keeps whatever settings it already
            ' shows.
            If DBConnectConfig Is Nothing = False Then
                DbLogonWithDBType1.DBConnectConfig = DBConnectConfig
            End If
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exception messages from the key list are reported here with their ExceptionType unchanged.
    ''' </summary>
    Private Sub WwdKeysControl1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles WwdKeysControl1.ExceptionMessage
        Try
            RaiseException(Message, ExceptionType)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub WwdKeysControl1_Message(ByVal What As String) Handles WwdKeysControl1.Message
        Try
            RaiseMessage(What)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exception messages from the logon control use the same path as those from the key list.
    ''' </summary>
    Private Sub DbLogonWithDBType1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles DbLogonWithDBType1.ExceptionMessage
        Try
            RaiseException(Message, ExceptionType)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub DbLogonWithDBType1_Message(ByVal What As String) Handles DbLogonWithDBType1.Message
        Try
            RaiseMessage(What)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public Event UpdateWWDConnections(ByVal WWDConnections As WWDConnections)
    ''' <summary>
    ''' Passes the collection from the key list to the host unchanged.
    ''' </summary>
    Private Sub WwdKeysControl1_UpdateWWDConnections(ByVal WWDConnections As WWDConnections) Handles WwdKeysControl1.UpdateWWDConnections
        Try
            RaiseEvent UpdateWWDConnections(WWDConnections)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public Event AddWWDConnectionCheckServer(ByVal WWDKey As String)
    ''' <summary>
    ''' Passes the key string to the host unchanged.
    ''' </summary>
    Private Sub WwdKeysControl1_AddWWDConnectionCheckServer(ByVal WWDKey As String) Handles WwdKeysControl1.AddWWDConnectionCheckServer
        Try
            RaiseEvent AddWWDConnectionCheckServer(WWDKey)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Public Event FindWWDConnectionCheckServer(ByVal WWDKey As String)
    ''' <summary>
    ''' Passes the key string to the host unchanged, in the same way as the add request.
    ''' </summary>
    Private Sub WwdKeysControl1_FindWWDConnectionCheckServer(ByVal WWDKey As String) Handles WwdKeysControl1.FindWWDConnectionCheckServer
        Try
            RaiseEvent FindWWDConnectionCheckServer(WWDKey)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The key list cannot reach its sibling directly, so its reset request arrives here and is
    ''' carried out on the logon control.
    ''' </summary>
    Private Sub WwdKeysControl1_DBLogonReset() Handles WwdKeysControl1.DBLogonReset
        Try
            DbLogonWithDBType1.Reset()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Catch variable is named Ex2 because Ex is already the parameter name.
    ''' </summary>
    Private Sub WwdKeysControl1_Exception(ByVal Ex As System.Exception) Handles WwdKeysControl1.Exception
        Try
            RaiseException(Ex)
        Catch Ex2 As Exception
            RaiseException(Ex2)
        End Try
    End Sub

    Private Sub WwdKeysControl1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WwdKeysControl1.ExceptionMessages
        Try
            RaiseException(Messages)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    Private Sub WwdKeysControl1_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles WwdKeysControl1.ExceptionReflection
        Try
            RaiseException(Ex, BustedObjectToReflect)
        Catch Ex2 As Exception
            RaiseException(Ex2)
        End Try
    End Sub

    Private Sub WwdKeysControl1_ExceptionURL(ByVal ErrorPageURL As String) Handles WwdKeysControl1.ExceptionURL
        Try
            RaiseException(ErrorPageURL)
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The key list is reset first; if that throws, the logon control's reset is skipped.
    ''' </summary>
    Public Sub Reset()
        Try
            WwdKeysControl1.Reset()
            DbLogonWithDBType1.Reset()
        Catch Ex As Exception
            RaiseException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raised only by the logon control's test-button handler above.
    ''' </summary>
    Public Event TestButton_Click(ByVal DBConnectConfig As DBConnectConfig, ByVal MessageWrapper As BooleanMessageWrapper)
End Class
