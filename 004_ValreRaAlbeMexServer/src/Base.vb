Imports System.Collections.Specialized
Imports System.Data
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.Base.Objects
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.AlbeMex.User.Com

''' <summary>
''' Base class that turns the AlbeMex interface calls into calls on one KeyedServer built for the
''' local machine name. Every interface member is a private explicit implementation, so callers
''' reach it only through the interface. KeyedServer events are handled below and routed into the
''' RaiseException overloads.
''' </summary>
Public MustInherit Class Base
    Inherits MarshalByRefObject
    Implements ValreRa.AlbeMex.Interface.AlbeMex

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this instance's Print, Message,
    ''' ExceptionMessage, Exception and ExceptionMessages events.
    ''' </summary>
    Private WithEvents mobjKeyedServer As KeyedServer
    ''' <summary>
    ''' Holds the wrapper passed to the most recent stored-procedure call and is never cleared.
    ''' Print events raised later, including during plain query calls, go to that same wrapper.
    ''' </summary>
    Private mobjPrintMessageWrapper As PrintMessageWrapper
    ''' <summary>
    ''' Shared, so one flag serves every instance of every derived class. Nothing in this class sets
    ''' it, so it starts False and every gated member raises the not-enabled error until other code
    ''' sets it.
    ''' </summary>
    Protected Shared Enabled As Boolean
    Protected Message As String = "OK"

    Public MustOverride ReadOnly Property CanConnect() As Boolean Implements ValreRa.AlbeMex.Interface.AlbeMex.CanConnect
    ''' <summary>
    ''' Derived classes supply enabling on a port and report the outcome as a BoolMessage.
    ''' </summary>
    Public MustOverride Function Enable(ByVal Port As Short) As BoolMessage Implements ValreRa.AlbeMex.Interface.AlbeMex.Enable

    Public Sub New()
        Try
            ' If this constructor throws, the field stays Nothing. RaiseException(ex) then fails
            ' on the Nothing field, and its catch writes the original message to the event log
            ' under "AlbeMex Server".
            mobjKeyedServer = New KeyedServer(System.Environment.MachineName)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Interface CanConnect overload, reachable only through the interface. When the shared flag is
    ''' off it raises the not-enabled error and then falls out of the Get, so the caller receives
    ''' the Boolean default, False.
    ''' </summary>
    Private ReadOnly Property CanConnectWWDKey(ByVal WWDKey As String) As Boolean Implements ValreRa.AlbeMex.Interface.AlbeMex.CanConnect
        Get
            Try
                If Enabled Then
                    Return mobjKeyedServer.CanConnect(WWDKey)
                Else
                    RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same gate as the Boolean overload, but returns whatever Ping result KeyedServer produces for
    ''' the key. When disabled it returns the Ping default.
    ''' </summary>
    Private ReadOnly Property CanConnectWWDKeyPing(ByVal WWDKey As String, ByVal Ping As Boolean) As Ping Implements ValreRa.AlbeMex.Interface.AlbeMex.CanConnect
        Get
            Try
                If Enabled Then
                    Return mobjKeyedServer.CanConnect(WWDKey, Ping)
                Else
                    RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Private Function ExecuteForSproc(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturns Implements ValreRa.AlbeMex.Interface.AlbeMex.Execute
        Try
            If Enabled Then
                ' The wrapper is stored before execution so that Print events raised while the
                ' procedure runs reach this caller.
                Me.mobjPrintMessageWrapper = PrintMessageWrapper

                mobjKeyedServer.Execute(StoredProcedure, WWDKey)

                Dim SPocReturns As StoredProcedureReturns

                ' Outputs and Returned are read from KeyedServer after the call, so they reflect
                ' the procedure just executed.
                SPocReturns.RtnSprocOutputs = mobjKeyedServer.Outputs
                SPocReturns.RtnSprocReturned = mobjKeyedServer.Returned
                Return SPocReturns
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExecuteForSprocDataTable(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturnsWithDataTable Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataTable
        Try
            If Enabled Then
                Me.mobjPrintMessageWrapper = PrintMessageWrapper

                Dim SPocReturns As StoredProcedureReturnsWithDataTable
                ' The table is fetched first, and only then are the output parameters and return
                ' value taken from the server.
                SPocReturns.RtnDataTable = mobjKeyedServer.ExecuteForDataTable(StoredProcedure, WWDKey)

                SPocReturns.RtnSprocOutputs = mobjKeyedServer.Outputs
                SPocReturns.RtnSprocReturned = mobjKeyedServer.Returned
                Return SPocReturns
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExecuteForSprocDataSet(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturnsWithDataSet Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataSet
        Try
            If Enabled Then
                Me.mobjPrintMessageWrapper = PrintMessageWrapper

                Dim SPocReturns As StoredProcedureReturnsWithDataSet
                ' Same order as the DataTable variant: run the procedure, then collect its outputs
                ' and return value.
                SPocReturns.RtnDataSet = mobjKeyedServer.ExecuteForDataSet(StoredProcedure, WWDKey)

                SPocReturns.RtnSprocOutputs = mobjKeyedServer.Outputs
                SPocReturns.RtnSprocReturned = mobjKeyedServer.Returned
                Return SPocReturns
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Query overloads take no print wrapper. Print events raised while they run go to whichever
    ''' wrapper the last stored-procedure call left in place.
    ''' </summary>
    Private Sub Execute(ByVal Query As String, ByVal WWDKey As String) Implements ValreRa.AlbeMex.Interface.AlbeMex.Execute
        Try
            If Enabled Then
                mobjKeyedServer.Execute(Query, WWDKey)
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Function ExecuteForDataTable(ByVal Query As String, ByVal WWDKey As String) As DataTable Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataTable
        Try
            If Enabled Then
                ' The result is returned by assigning to the function name. On the not-enabled
                ' path nothing is assigned, so Nothing comes back.
                ExecuteForDataTable = mobjKeyedServer.ExecuteForDataTable(Query, WWDKey)
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExecuteForDataSet(ByVal Query As String, ByVal WWDKey As String) As DataSet Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataSet
        Try
            If Enabled Then
                ExecuteForDataSet = mobjKeyedServer.ExecuteForDataSet(Query, WWDKey)
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExecuteForRowsAffected(ByVal Query As String, ByVal WWDKey As String) As Integer Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForRowsAffected
        Try
            If Enabled Then
                ' When disabled, no value is assigned and the caller receives 0.
                ExecuteForRowsAffected = mobjKeyedServer.ExecuteForRowsAffected(Query, WWDKey)
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExecuteForScalarValue(ByVal Query As String, ByVal WWDKey As String) As Object Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForScalarValue
        Try
            If Enabled Then
                ' A scalar of any type comes back as Object, or Nothing when the gate is closed.
                ExecuteForScalarValue = mobjKeyedServer.ExecuteForScalarValue(Query, WWDKey)
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExecuteForIdentity(ByVal Query As String, ByVal WWDKey As String) As Integer Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForIdentity
        Try
            If Enabled Then
                ' The identity value is returned as Integer, and 0 is returned when the gate is
                ' closed.
                ExecuteForIdentity = mobjKeyedServer.ExecuteForIdentity(Query, WWDKey)
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Forwards server print output to the stored wrapper. If no stored-procedure call has supplied
    ''' one yet, the message is dropped.
    ''' </summary>
    Private Sub Print_Event(ByVal Message As PrintMessage) Handles mobjKeyedServer.Print
        Try
            If Enabled Then
                If Not mobjPrintMessageWrapper Is Nothing Then
                    mobjPrintMessageWrapper.Send(Message)
                End If
            Else
                RaiseException("Server." & "Base" & " not Enabled.", ExceptionType.Server)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Matches by substring: InStr gives a 1-based position, or 0 when the text is absent. For
    ''' example, "Server Error: No dataset returned." contains the second text, so the result is
    ''' True. Any other message falls off the end and yields False.
    ''' </summary>
    Private Function HandledExMessage(ByVal Message As String) As Boolean
        Try
            If InStr(Message, "No datatable returned.") > 0 Then
                Return True
            Else
                If InStr(Message, "No dataset returned.") > 0 Then
                    Return True
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles the server's Message event by passing the text back to the server's own
    ''' RaiseMessage.
    ''' </summary>
    Private Sub RaiseMessage(ByVal What As String) Handles mobjKeyedServer.Message
        Try
            mobjKeyedServer.RaiseMessage(What)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Used both as the ExceptionMessage handler and by every gated member. For example,
    ''' ExceptionType.Server with "Server.Base not Enabled." becomes "Server Error: Server.Base not
    ''' Enabled." Messages recognised as no-table or no-dataset results are swallowed.
    ''' </summary>
    Private Sub RaiseException(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjKeyedServer.ExceptionMessage
        Try
            If HandledExMessage(Message) = False Then
                Dim Mesg As String = ExceptionType.ToString & " Error: " & Message
                RaiseException(Mesg)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Protected so derived classes can report through the same path. If the server cannot raise
    ''' the exception, the catch logs the original Ex.Message, not the inner failure.
    ''' </summary>
    Protected Sub RaiseException(ByVal Ex As Exception)
        Try
            mobjKeyedServer.RaiseException(Ex)
        Catch innerEx As Exception
            EventLog.WriteEntry("AlbeMex Server", Ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' If the server rejects the text, the failure is handed to the exception overload, which ends
    ''' at the event log.
    ''' </summary>
    Private Sub RaiseException(ByVal Message As String)
        Try
            mobjKeyedServer.RaiseException(Message)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-raises through the server. If that throws, the new exception takes the same path and
    ''' finally falls back to the event log.
    ''' </summary>
    Private Sub mobjKeyedServer_Exception(ByVal Ex As System.Exception) Handles mobjKeyedServer.Exception
        Try
            mobjKeyedServer.RaiseException(Ex)
        Catch innerEx As Exception
            RaiseException(innerEx)
        End Try
    End Sub

    ''' <summary>
    ''' Raises each collected message separately and in order. An empty collection raises nothing,
    ''' and with no Try block any failure leaves this handler.
    ''' </summary>
    Private Sub mobjKeyedServer_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjKeyedServer.ExceptionMessages
        Dim Message As String
        Dim Enumerator As StringEnumerator = ErrorMessages.GetEnumerator
        While Enumerator.MoveNext
            Message = Enumerator.Current

            mobjKeyedServer.RaiseException(Message)
        End While

    End Sub

End Class
