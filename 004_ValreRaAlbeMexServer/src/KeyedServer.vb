' Runs database work for callers who present a key. The constructor opens an administration proxy
' once; every call then asks that proxy to turn the key into a connection configuration, builds a
' new database server object from it, and runs the query or stored procedure. A rejected key is
' reported back through the proxy, and other lookup results become exceptions. Failures are caught
' and sent through RaiseException, which goes to the proxy or, when there is no proxy, to the
' Windows event log. The method then ends with its return type's default value. Print, message and
' exception events from the current database server are forwarded in the same way.
Imports ValreRa.NetzFrame.Syztem
Imports System.Collections.Specialized

''' <summary>
''' Two- and three-part messages go to the ObjectZ base class through MyBase.RaiseMessage. One-part
''' messages and exceptions go to the proxy.
''' </summary>
Public NotInheritable Class KeyedServer
    Inherits ObjectZ

    ''' <summary>
    ''' Every keyed call replaces this object. Because the field is WithEvents, the Handles routines
    ''' below move to the new instance, and events from earlier instances are no longer forwarded.
    ''' </summary>
    Private WithEvents mobjDatabaseServer As ValreRa.NetzFrame.Data.base.Server

    ''' <summary>
    ''' Raised by mobjDatabaseServer_Print whenever the current database server raises its own Print
    ''' event.
    ''' </summary>
    Public Event Print(ByVal Message As NetzFrame.Data.base.Objects.PrintMessage)

    ''' <summary>
    ''' Only the stored-procedure overloads set this and mobjReturned. They clear both first, so
    ''' a rejected key or failed call leaves them Nothing. Query overloads leave the old values,
    ''' so Outputs and Returned may belong to an earlier call.
    ''' </summary>
    Private mobjSprocOutputs As NetzFrame.Data.base.Objects.SprocOutputs
    Private mobjReturned As Object
    ''' <summary>
    ''' Assigned once by the constructor. It supplies the key lookup and wrong-key reporting, and it
    ''' receives exceptions and one-part messages.
    ''' </summary>
    Private mobjProxy As ValreRa.AlbeMex.Admin.[Interface].WWD_Administration

    ''' <summary>
    ''' Holds the result of the latest key lookup. Every keyed call overwrites it and reads it only
    ''' within that same call.
    ''' </summary>
    Private mobjDBCFR As AlbeMex.Connections.DBConnectConfigReturn

    Public Sub New(ByVal WWDServer_DomainHost As String)

        Try

            Dim lobjService As New Admin.Client.Proxy
            ' The host comes from the caller, but the port is fixed at 888.
            lobjService.Configure(WWDServer_DomainHost, 888)
            lobjService.Open()

            ' The proxy is stored only after Open succeeds. If Configure or Open throws,
            ' mobjProxy stays Nothing, and every later call fails at WWDConnection. Those
            ' exceptions are then written to the event log.
            Me.mobjProxy = lobjService

        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the database server's own CanConnect answer for the key's database. A rejected key
    ''' or a caught exception leaves the Get without a Return, so the result is False.
    ''' </summary>
    Public ReadOnly Property CanConnect(ByVal WWDKey As String) As Boolean
        Get
            Try

                mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

                If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                    ' A new server object is built on every call, so each call connects with the
                    ' configuration looked up for its own key.
                    Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                    Return Me.mobjDatabaseServer.CanConnect

                Else

                    Me.HandleDBConfigError(mobjDBCFR, WWDKey)

                End If


            Catch ex As System.Exception

                'store this exception
                Me.RaiseException(ex)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Passes True to the server's CanConnect and returns its Ping object. The result is Nothing
    ''' when the key is rejected or an exception is caught.
    ''' </summary>
    Public ReadOnly Property CanConnect(ByVal WWDKey As String, ByVal Ping As Boolean) As NetzFrame.Data.base.Objects.Ping
        Get
            Try

                mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

                If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                    Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                    Return Me.mobjDatabaseServer.CanConnect(True)

                Else

                    Me.HandleDBConfigError(mobjDBCFR, WWDKey)

                End If


            Catch ex As System.Exception

                'store this exception
                Me.RaiseException(ex)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs a stored procedure and discards any result set. Read Outputs and Returned afterwards,
    ''' before the next stored-procedure call replaces them.
    ''' </summary>
    Public Sub Execute(ByVal StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure, ByVal WWDKey As String)

        Try

            Me.mobjSprocOutputs = Nothing
            Me.mobjReturned = Nothing

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Me.mobjDatabaseServer.Execute(StoredProcedure)

                ' These are copied only after Execute returns. If Execute throws, both fields stay
                ' Nothing from the clearing above.
                Me.mobjSprocOutputs = Me.mobjDatabaseServer.Outputs
                Me.mobjReturned = Me.mobjDatabaseServer.Returned

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the procedure's table, or Nothing when the key is rejected or an exception is
    ''' caught.
    ''' </summary>
    Public Function ExecuteForDataTable(ByVal StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure, ByVal WWDKey As String) As System.Data.DataTable

        Try

            Me.mobjSprocOutputs = Nothing
            Me.mobjReturned = Nothing

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Dim myData As DataTable = Me.mobjDatabaseServer.ExecuteForDataTable(StoredProcedure)

                ' Outputs and Returned are stored before the table is returned, so the caller can
                ' read them as soon as it has the table.
                Me.mobjSprocOutputs = Me.mobjDatabaseServer.Outputs
                Me.mobjReturned = Me.mobjDatabaseServer.Returned

                Return myData

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Same flow as the DataTable overload, but the stored procedure's results come back as a
    ''' DataSet.
    ''' </summary>
    Public Function ExecuteForDataSet(ByVal StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure, ByVal WWDKey As String) As System.Data.DataSet

        Try

            Me.mobjSprocOutputs = Nothing
            Me.mobjReturned = Nothing

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Dim myData As DataSet = Me.mobjDatabaseServer.ExecuteForDataSet(StoredProcedure)

                Me.mobjSprocOutputs = Me.mobjDatabaseServer.Outputs
                Me.mobjReturned = Me.mobjDatabaseServer.Returned

                Return myData

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Nothing until a stored-procedure overload has completed successfully.
    ''' </summary>
    Public ReadOnly Property Outputs() As NetzFrame.Data.base.Objects.SprocOutputs
        Get
            Try

                Return Me.mobjSprocOutputs

            Catch ex As System.Exception

                'store this exception
                Me.RaiseException(ex)

            End Try

        End Get
    End Property

    Public ReadOnly Property Returned() As Object
        Get
            Try

                Return Me.mobjReturned

            Catch ex As System.Exception

                'store this exception
                Me.RaiseException(ex)

            End Try

        End Get
    End Property

    Private Sub PrintHandler(ByVal Message As NetzFrame.Data.base.Objects.PrintMessage)

        RaiseEvent Print(Message)

    End Sub

    ''' <summary>
    ''' Runs a query with no result. A rejected key or an error reaches the caller only through
    ''' RaiseException and the event paths.
    ''' </summary>
    Public Sub Execute(ByVal Query As String, ByVal WWDKey As String)

        Try

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Me.mobjDatabaseServer.Execute(Query)

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing when the key is rejected or an exception is caught.
    ''' </summary>
    Public Function ExecuteForDataTable(ByVal Query As String, ByVal WWDKey As String) As System.Data.DataTable

        Try

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Return Me.mobjDatabaseServer.ExecuteForDataTable(Query)

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    Public Function ExecuteForDataSet(ByVal Query As String, ByVal WWDKey As String) As System.Data.DataSet

        Try

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Return Me.mobjDatabaseServer.ExecuteForDataSet(Query)

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the key is rejected or an exception is caught. That value looks the same as a
    ''' query that changed no rows.
    ''' </summary>
    Public Function ExecuteForRowsAffected(ByVal Query As String, ByVal WWDKey As String) As Integer

        Try

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Return Me.mobjDatabaseServer.ExecuteForRowsAffected(Query)

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing when the key is rejected or an exception is caught.
    ''' </summary>
    Public Function ExecuteForScalarValue(ByVal Query As String, ByVal WWDKey As String) As Object

        Try

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Return Me.mobjDatabaseServer.ExecuteForScalarValue(Query)

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the key is rejected or an exception is caught.
    ''' </summary>
    Public Function ExecuteForIdentity(ByVal Query As String, ByVal WWDKey As String) As Integer

        Try

            mobjDBCFR = Me.mobjProxy.WWDConnection(WWDKey)

            If (mobjDBCFR.WWDKeyError = Connections.ErrorType.NoError) Then

                Me.mobjDatabaseServer = New NetzFrame.Data.base.Server(mobjDBCFR.DBConnectConfig)
                Return Me.mobjDatabaseServer.ExecuteForIdentity(Query)

            Else

                Me.HandleDBConfigError(mobjDBCFR, WWDKey)

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Forwards Print from whichever server instance currently occupies the WithEvents field.
    ''' </summary>
    Private Sub mobjDatabaseServer_Print(ByVal Message As NetzFrame.Data.base.Objects.PrintMessage) Handles mobjDatabaseServer.Print

        RaiseEvent Print(Message)

    End Sub

    ''' <summary>
    ''' Handles a lookup result whose WWDKeyError is not NoError. Nothing is thrown back to the
    ''' keyed caller, which just receives its default result.
    ''' </summary>
    Private Sub HandleDBConfigError(ByVal BadDBConfigReturn As Connections.DBConnectConfigReturn, ByVal WWDKey As String)

        Try

            ' A wrong key and a wrong PIN are treated alike. The key is reported through
            ' ReceivedWrongKey, and no exception is raised. If there is no proxy, nothing is
            ' reported.
            If BadDBConfigReturn.WWDKeyError = AlbeMex.Connections.ErrorType.WrongIDKey Then

                If (Me.mobjProxy IsNot Nothing) Then Me.mobjProxy.ReceivedWrongKey(WWDKey)


            ElseIf BadDBConfigReturn.WWDKeyError = AlbeMex.Connections.ErrorType.WrongPin Then

                If (Me.mobjProxy IsNot Nothing) Then Me.mobjProxy.ReceivedWrongKey(WWDKey)

            ElseIf BadDBConfigReturn.WWDKeyError = AlbeMex.Connections.ErrorType.WWDUnavailable Then

                ' This and the next Throw are caught by this method's own Catch, so they become
                ' RaiseException reports and do not reach the caller.
                Throw New Exception("WWD Host Not Available Error")

            Else


                Throw New Exception("WWD Server Exception Error")

            End If


        Catch ex As System.Exception

            'store this exception
            Me.RaiseException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Sends the exception to the proxy when one exists, and otherwise writes its message to the
    ''' event log. If the proxy call itself fails, the log gets the message of that failure, not of
    ''' Ex.
    ''' </summary>
    Friend Overloads Sub RaiseException(ByVal Ex As Exception)

        Try

            If Me.mobjProxy Is Nothing = False Then Me.mobjProxy.RaiseException(Ex) Else Me.WriteError(Ex.Message)

        Catch exx As Exception

            Me.WriteError(exx.Message)

        End Try

    End Sub

    ''' <summary>
    ''' If the proxy call fails, the failure goes to the Exception overload. That overload can still
    ''' reach the event log.
    ''' </summary>
    Friend Overloads Sub RaiseException(ByVal Message As String)

        Try

            If Me.mobjProxy Is Nothing = False Then Me.mobjProxy.RaiseException(Message) Else Me.WriteError(Message)

        Catch exx As Exception

            Me.RaiseException(exx)

        End Try

    End Sub

    ''' <summary>
    ''' With no proxy, the message is dropped; unlike exceptions, it is not written to the event
    ''' log.
    ''' </summary>
    Friend Overloads Sub RaiseMessage(ByVal What As String)

        Try

            If Me.mobjProxy Is Nothing = False Then Me.mobjProxy.RaiseMessage(What)

        Catch exx As Exception

            Me.RaiseException(exx)

        End Try

    End Sub


    Private Sub mobjDatabaseServer_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjDatabaseServer.ExceptionMessage
        Try

            ' The enum member's name leads the text. For example, a member named T and the message
            ' "timeout" produce "T Error: timeout".
            Dim strExceptionTypeAsString As String = ExceptionType.ToString

            Dim werx_Message As String = strExceptionTypeAsString & " Error: " & Message

            Me.RaiseException(werx_Message)


        Catch ex As Exception

            Me.RaiseException(ex)

        End Try
    End Sub

    Private Sub mobjDatabaseServer_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjDatabaseServer.ExceptionMessages
        Try

            ' Each message is sent separately, in collection order. An exception ends the loop, so
            ' later messages are not sent and the failure is reported instead.
            For Each ExMessage As String In ErrorMessages

                Me.RaiseException(ExMessage)

            Next


        Catch ex As Exception

            Me.RaiseException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' The page address is passed on as a plain exception message string.
    ''' </summary>
    Private Sub mobjDatabaseServer_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjDatabaseServer.ExceptionPage

        Me.RaiseException(ErrorPageURL)

    End Sub

    Private Sub mobjDatabaseServer_Exception(ByVal Ex As System.Exception) Handles mobjDatabaseServer.Exception

        Me.RaiseException(Ex)

    End Sub

    ''' <summary>
    ''' Only the exception is forwarded. The object passed along with it is not used.
    ''' </summary>
    Private Sub mobjDatabaseServer_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjDatabaseServer.ExceptionReflection

        Me.RaiseException(Ex)

    End Sub

    Private Sub mobjDatabaseServer_Message(ByVal What As String) Handles mobjDatabaseServer.Message

        Me.RaiseMessage(What)

    End Sub

    Private Sub mobjDatabaseServer_Message2(ByVal What As String, ByVal What2 As String) Handles mobjDatabaseServer.Message2

        ' Goes to the base class, not the proxy, so it is sent whether or not a proxy exists.
        MyBase.RaiseMessage(What, What2)

    End Sub

    Private Sub mobjDatabaseServer_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjDatabaseServer.Message3

        MyBase.RaiseMessage(What, What2, What3)

    End Sub

    Private Sub WriteError(ByVal Message As String)

        ' Writes an Error-type entry under the event source name "AlbeMex Server".
        EventLog.WriteEntry("AlbeMex Server", Message, EventLogEntryType.Error)

    End Sub

End Class
