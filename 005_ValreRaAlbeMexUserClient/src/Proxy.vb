' Client-side proxy that forwards query and stored procedure requests to a remote server object
' and reports the results through events instead of return values alone. Configure validates its
' input and builds an HTTP or HTTPS channel config for the base proxy; Open then obtains the
' remote object, and every Execute variant calls through it, so the order Configure, Open, Execute
' is required. Errors from remote calls go to a shared MessageCatcher, whose events are forwarded
' to the base class Raise methods. Desk files are sectioned files read by section and key, and a
' batch of them can be run one file at a time and stopped between files.
#Region " Option "

Option Explicit On

#End Region
#Region " Compiler Constants "


#End Region
#Region " Imports "


Imports ValreRa.NetzFrame.Data.Memory.Qoder
Imports ValreRa.NetzFrame.Data.Remoting
Imports ValreRa.NetzFrame.Data.Remoting.Channels.Proxy
Imports ValreRa.NetzFrame.Syztem


#End Region


''' <summary>
''' The query interface members are private, so they are reached only through QueryProxy or from
''' inside this class. The stored procedure members are split: Execute is public, and the table and
''' set variants are private.
''' </summary>
Public Class Proxy
  Inherits NetzFrame.Data.Remoting.Client.Proxy
  Implements StoredProcedureProxy
  Implements QueryProxy
  Implements DataDeskFileProxy
  Implements Extended


#Region " Event "


  Public Event Exception2(ByVal Message As String, ByVal ExceptionType As ExceptionType)


#Region " Interface.StoredProcedureProxy Events "


  ''' <summary>
  ''' The two interfaces declare events with the same names. Separate events keep
  ''' StoredProcedureProxy subscribers apart from DataDeskFileProxy subscribers: the stored
  ''' procedure ones are public, for callers that hold the Proxy itself, and the desk file ones are
  ''' reached through their interface.
  ''' </summary>
  Public Event Print(ByVal This As NetzFrame.Data.base.Objects.PrintMessage) Implements StoredProcedureProxy.Print

  ''' <summary>
  ''' Raised only by the StoredProcedureProxy methods, and only when the server result carries a
  ''' non-Nothing value.
  ''' </summary>
  Public Event StoredProcedureReturn(ByVal RtnSprocReturned As Object) Implements StoredProcedureProxy.StoredProcedureReturn

  Public Event StoredProcedureOutputs(ByVal RtnSprocOutputs As NetzFrame.Data.base.Objects.SprocOutputs) Implements StoredProcedureProxy.StoredProcedureOutputs


#End Region
#Region " Interface.DataDeskFileProxy Events "


  ''' <summary>
  ''' These interface events are raised only by the desk file path further down.
  ''' </summary>
  Private Event ScalarValueReturn(ByVal This As Object) Implements DataDeskFileProxy.ScalarValueReturn

  Private Event DataTableReturn(ByVal This As System.Data.DataTable) Implements DataDeskFileProxy.DataTableReturn

  Private Event DataSetReturn(ByVal This As System.Data.DataSet) Implements DataDeskFileProxy.DataSetReturn

  Private Event IdentityReturn(ByVal This As Integer) Implements DataDeskFileProxy.IdentityReturn

  Private Event RowsAffectedReturn(ByVal This As Integer) Implements DataDeskFileProxy.RowsAffectedReturn

  ''' <summary>
  ''' BeginExecute and EndExecute bracket each file in a batch. EndExecute still fires when that
  ''' file failed, because the single-file Execute catches its own exceptions.
  ''' </summary>
  Private Event BeginExecute() Implements DataDeskFileProxy.BeginExecute

  ''' <summary>
  ''' Unlike the public events, the two "2" events are raised even when the value they carry is
  ''' Nothing.
  ''' </summary>
  Private Event StoredProcedureReturn2(ByVal This As Object) Implements DataDeskFileProxy.StoredProcedureReturn

  Private Event StoredProcedureOutputs2(ByVal This As NetzFrame.Data.base.Objects.SprocOutputs) Implements DataDeskFileProxy.StoredProcedureOutputs

  Private Event Print2(ByVal This As NetzFrame.Data.base.Objects.PrintMessage) Implements DataDeskFileProxy.Print

  Private Event EndExecute() Implements DataDeskFileProxy.EndExecute


#End Region


#End Region
  ''' <summary>
  ''' Created on first use by the Sprocket property, not in the constructor.
  ''' </summary>
  Private WithEvents mobjSprocket As Sprocket
  ''' <summary>
  ''' Shared sink for remote-call errors. Its events are re-raised through the base class Raise
  ''' methods in the handlers below.
  ''' </summary>
  Private WithEvents mobjMessageCatcher As MessageCatcher
  ''' <summary>
  ''' Passed to every remote stored procedure call so that server print output comes back through
  ''' its Received event.
  ''' </summary>
  Private WithEvents mobjPrintMessageWrapper As NetzFrame.Data.base.Objects.PrintMessageWrapper
  ''' <summary>
  ''' Reset at the start of each batch and set by Cancel. It is checked before each file is run.
  ''' </summary>
  Private mbooCancel As Boolean
  ''' <summary>
  ''' Remains Nothing until Open succeeds. The CanConnect overloads treat Nothing as "not
  ''' connected", while the Execute methods call it directly inside their Try blocks.
  ''' </summary>
  Private mobjRemoServer As [Interface].AlbeMex
  ''' <summary>
  ''' Set by Configure on invalid input or a missing key file. No code in this class clears it, so
  ''' once it is set Open keeps refusing for the life of the instance.
  ''' </summary>
  Private mbooConfigError As Boolean


#Region " New "
#Region " Shared "


  ''' <summary>
  ''' Failures while creating the catcher or the print wrapper are reported through RaiseException
  ''' rather than thrown. The instance can therefore exist with those fields still Nothing.
  ''' </summary>
  Public Sub New()
    MyBase.New(NetzFrame.Assembly.Local.Location)
    Try
      Me.mobjMessageCatcher = New MessageCatcher
      Me.mobjPrintMessageWrapper = New NetzFrame.Data.base.Objects.PrintMessageWrapper
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub


#End Region
#End Region
#Region " Public "
#Region " Shared "


  ''' <summary>
  ''' All three checks feed one flag, so the config is rejected when any of them fails. For example,
  ''' host "srv" with port 0 sets the error flag, raises a Critical exception and never reaches
  ''' MyBase.Configure. Because the port is Int16, values above 32767 cannot be passed at all.
  ''' </summary>
  Public Sub Configure(ByVal DomainHost As String, _
                       ByVal HTTPorHTTPSChannelPort As Int16, _
                       ByVal ProtocolType As ProtocolType, _
                       Optional ByVal UseDefaultProxy As Boolean = True)
    Try
      Dim Bad As Boolean
      If DomainHost = "" Then Bad = True
      If HTTPorHTTPSChannelPort < 1 Then Bad = True
      If ProtocolType = ProtocolType.Null Then Bad = True


      If Bad = False Then
        Dim mobReturns As HttpClientChannelConfig
        ' Only HTTP and HTTPS build a config. Any other non-Null value leaves mobReturns as
        ' Nothing, and that is what reaches MyBase.Configure.
        Select Case ProtocolType
          Case ProtocolType.HTTP
            ' The file name is appended to CallerLocation with no separator, so CallerLocation
            ' must already end with one for the path to point inside that directory.
            Dim strKey As String = Me.CallerLocation & "ValreRa.AlbeMex.128.dat"
            If System.IO.File.Exists(strKey) Then
              mobReturns = New NetzFrame.Data.Remoting.ChannelConfig
              mobReturns.Port = HTTPorHTTPSChannelPort
              mobReturns.UseDefaultProxy = UseDefaultProxy
              mobReturns.EncryptionKeyPathFileName = strKey
              mobReturns.MarshalByRefObjectType = "ValreRa.AlbeMex.Server.Stub"
              mobReturns.DomainHost = DomainHost
              ' The HTTP channel needs the key file above and uses the plain stub type. A missing
              ' file sets the error flag and sends a message through the catcher instead of
              ' throwing.
              mobReturns.HTTPChannelType = HTTPChannelType.DecryptedHTTPChannel
            Else
              Me.mbooConfigError = True
              Me.mobjMessageCatcher.Listen("ValreRa.AlbeMex.128.dat Does not exist.")
            End If

          ' HTTPS needs no key file. It uses the SSL stub and appends "/AlbeMex" to the host, so
          ' "srv" becomes "srv/AlbeMex".
          Case ProtocolType.HTTPS
            mobReturns = New NetzFrame.Data.Remoting.ChannelConfig
            mobReturns.Port = HTTPorHTTPSChannelPort
            mobReturns.UseDefaultProxy = UseDefaultProxy
            mobReturns.MarshalByRefObjectType = "ValreRa.AlbeMex.Server.SSL.Stub"
            mobReturns.DomainHost = DomainHost & "/AlbeMex"
            mobReturns.HTTPChannelType = HTTPChannelType.SecureHTTPChannel
        End Select

        ' Because this reads the field and not the local Bad, a flag left by an earlier call also
        ' blocks configuration here.
        If Not mbooConfigError Then
          MyBase.Configure(NetzFrame.Data.Remoting.Client.ProxyType.Remoting, DirectCast(mobReturns, NetzFrame.Data.Remoting.ChannelConfig))
        End If
      Else
        Me.mbooConfigError = True
        Me.RaiseException("User Client Proxy configuration incorrect.", ExceptionType.Critical)
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Refuses with a warning while the config error flag is set. Calling Open again closes the
  ''' current remote connection first, and the remote object is then replaced.
  ''' </summary>
  Public Sub Open()
    Try
      If Me.mbooConfigError Then
        Me.RaiseWarning("Error occurred in Configure, fix error before Open.")
        Exit Sub
      End If
      If Not Me.mobjRemoServer Is Nothing Then
        Me.Close(NetzFrame.Data.Remoting.Client.ProxyType.Remoting)
      End If
      Me.mobjRemoServer = MyBase.Open(GetType([Interface].AlbeMex))
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub


#Region " CanConnect "


  ''' <summary>
  ''' All three overloads report failure as a value instead of throwing. Any exception text is sent
  ''' to the message catcher.
  ''' </summary>
  Public ReadOnly Property CanConnect() As Boolean
    Get
      Try
        If Me.mobjRemoServer Is Nothing Then Return False
        Return Me.mobjRemoServer.CanConnect
      Catch ex As Exception
        Me.mobjMessageCatcher.Listen(ex.Message)
        Return False
      End Try
    End Get
  End Property

  Public ReadOnly Property CanConnect(ByVal WWDKey As String) As Boolean
    Get
      Try
        ' An empty key returns False before the connection is checked.
        If WWDKey = "" Then
          Return False
        Else
          If Me.mobjRemoServer Is Nothing Then Return False
          Return Me.mobjRemoServer.CanConnect(WWDKey)
        End If
      Catch ex As Exception
        Me.mobjMessageCatcher.Listen(ex.Message)
        Return False
      End Try
    End Get
  End Property

  ''' <summary>
  ''' The server always receives True for the ping flag, whatever is passed as Ping. The returned
  ''' Ping carries the DatabaseProductType that the desk file path uses.
  ''' </summary>
  Public ReadOnly Property CanConnect(ByVal WWDKey As String, ByVal Ping As Boolean) As NetzFrame.Data.base.Objects.Ping
    Get
      Try
        If Me.mobjRemoServer Is Nothing Then
          CanConnect.Connection_Succeeded = False
        Else
          CanConnect = Me.mobjRemoServer.CanConnect(WWDKey, True)
        End If
      Catch ex As Exception
        CanConnect.Connection_Succeeded = False
        Me.mobjMessageCatcher.Listen(ex.Message)
      End Try
    End Get
  End Property


#End Region


#Region " StoredProcedureProxy "


  ''' <summary>
  ''' The outputs event is raised before the return value event, and each is raised only when it is
  ''' non-Nothing. If the remote object is missing or the call fails, the error goes to the catcher
  ''' and no event fires.
  ''' </summary>
  Public Sub Execute(ByVal StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure, ByVal WWDKey As String) Implements StoredProcedureProxy.Execute
    Try
      Dim objStoredProcedureReturns As AlbeMex.User.Com.StoredProcedureReturns
      objStoredProcedureReturns = Me.mobjRemoServer.Execute(StoredProcedure, WWDKey, Me.mobjPrintMessageWrapper)
      If Not objStoredProcedureReturns.RtnSprocOutputs Is Nothing Then
        RaiseEvent StoredProcedureOutputs(objStoredProcedureReturns.RtnSprocOutputs)
      End If
      If Not objStoredProcedureReturns.RtnSprocReturned Is Nothing Then
        RaiseEvent StoredProcedureReturn(objStoredProcedureReturns.RtnSprocReturned)
      End If
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' If the call fails, the catch block falls through and the function returns Nothing, the VB
  ''' default for a reference type.
  ''' </summary>
  Private Function ExecuteForDataTable(ByVal StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure, ByVal WWDKey As String) As System.Data.DataTable Implements StoredProcedureProxy.ExecuteForDataTable
    Try
      Dim StoredProcedureReturnsWithDataTable As AlbeMex.User.Com.StoredProcedureReturnsWithDataTable
      StoredProcedureReturnsWithDataTable = Me.mobjRemoServer.ExecuteForDataTable(StoredProcedure, WWDKey, Me.mobjPrintMessageWrapper)
      If Not StoredProcedureReturnsWithDataTable.RtnSprocOutputs Is Nothing Then
        RaiseEvent StoredProcedureOutputs(StoredProcedureReturnsWithDataTable.RtnSprocOutputs)
      End If
      If Not StoredProcedureReturnsWithDataTable.RtnSprocReturned Is Nothing Then
        RaiseEvent StoredProcedureReturn(StoredProcedureReturnsWithDataTable.RtnSprocReturned)
      End If
      Return StoredProcedureReturnsWithDataTable.RtnDataTable
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Same flow as the DataTable variant, returning the DataSet, or Nothing after a caught error.
  ''' </summary>
  Private Function ExecuteForDataSet(ByVal StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure, ByVal WWDKey As String) As System.Data.DataSet Implements StoredProcedureProxy.ExecuteForDataSet
    Try
      Dim StoredProcedureReturnsWithDataSet As AlbeMex.User.Com.StoredProcedureReturnsWithDataSet
      StoredProcedureReturnsWithDataSet = Me.mobjRemoServer.ExecuteForDataSet(StoredProcedure, WWDKey, Me.mobjPrintMessageWrapper)
      If Not StoredProcedureReturnsWithDataSet.RtnSprocOutputs Is Nothing Then
        RaiseEvent StoredProcedureOutputs(StoredProcedureReturnsWithDataSet.RtnSprocOutputs)
      End If
      If Not StoredProcedureReturnsWithDataSet.RtnSprocReturned Is Nothing Then
        RaiseEvent StoredProcedureReturn(StoredProcedureReturnsWithDataSet.RtnSprocReturned)
      End If
      Return StoredProcedureReturnsWithDataSet.RtnDataSet
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function


#End Region
#Region " QueryProxy "


  ''' <summary>
  ''' Query calls pass no print wrapper and raise no events. Results come back only as return
  ''' values.
  ''' </summary>
  Private Sub Execute(ByVal Query As String, ByVal WWDKey As String) Implements QueryProxy.Execute
    Try
      Me.mobjRemoServer.Execute(Query, WWDKey)
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Sub


  Private Function ExecuteForDataTable(ByVal Query As String, ByVal WWDKey As String) As System.Data.DataTable Implements QueryProxy.ExecuteForDataTable
    Try
      Return Me.mobjRemoServer.ExecuteForDataTable(Query, WWDKey)
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function

  Private Function ExecuteForDataSet(ByVal Query As String, ByVal WWDKey As String) As System.Data.DataSet Implements QueryProxy.ExecuteForDataSet
    Try
      Return Me.mobjRemoServer.ExecuteForDataSet(Query, WWDKey)
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Integer results come back as 0 when the call fails, because the catch falls through to the
  ''' default value. The same holds for ExecuteForIdentity.
  ''' </summary>
  Private Function ExecuteForRowsAffected(ByVal Query As String, ByVal WWDKey As String) As Integer Implements QueryProxy.ExecuteForRowsAffected
    Try
      Return Me.mobjRemoServer.ExecuteForRowsAffected(Query, WWDKey)
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function

  Private Function ExecuteForScalarValue(ByVal Query As String, ByVal WWDKey As String) As Object Implements QueryProxy.ExecuteForScalarValue
    Try
      Return Me.mobjRemoServer.ExecuteForScalarValue(Query, WWDKey)
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function

  Private Function ExecuteForIdentity(ByVal Query As String, ByVal WWDKey As String) As Integer Implements QueryProxy.ExecuteForIdentity
    Try
      Return Me.mobjRemoServer.ExecuteForIdentity(Query, WWDKey)
    Catch ex As Exception
      Me.mobjMessageCatcher.Listen(ex.Message)
    End Try
  End Function


#End Region
#End Region
#End Region
#Region " Private "
#Region " Shared "


#Region " Event Handler "


  ''' <summary>
  ''' Each print message goes to both the public Print event and the interface Print2 event, in that
  ''' order, so subscribers of either interface receive all server print output.
  ''' </summary>
  Private Sub mobjPrintMessageWrapper_Received(ByVal This As NetzFrame.Data.base.Objects.PrintMessage) Handles mobjPrintMessageWrapper.Received
    Try
      RaiseEvent Print(This)
      RaiseEvent Print2(This)
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub


#End Region


  ''' <summary>
  ''' Each catcher handler forwards to the matching base Raise overload, so errors caught anywhere
  ''' in this class surface through the base class's own reporting.
  ''' </summary>
  Private Sub mobjMessageCatcher_Message(ByVal What As String) Handles mobjMessageCatcher.Message
    Me.RaiseMessage(What)
  End Sub

  Private Sub mobjMessageCatcher_Exception(ByVal Ex As Exception) Handles mobjMessageCatcher.Exception
    Me.RaiseException(Ex)
  End Sub


#Region " MessageCatcher-EventHandlers "


  Private Sub mobjMessageCatcher_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As NetzFrame.Syztem.ExceptionType) Handles mobjMessageCatcher.ExceptionMessage
    Me.RaiseException(ErrorMessage, ExceptionType)
  End Sub

  Private Sub mobjMessageCatcher_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjMessageCatcher.ExceptionMessages
    Me.RaiseException(ErrorMessages)
  End Sub

  Private Sub mobjMessageCatcher_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjMessageCatcher.ExceptionPage
    Me.RaiseException(ErrorPageURL)
  End Sub

  Private Sub mobjMessageCatcher_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjMessageCatcher.ExceptionReflection
    Me.RaiseException(Ex, BustedObjectToReflect)
  End Sub

  Private Sub mobjMessageCatcher_Message2(ByVal What As String, ByVal What2 As String) Handles mobjMessageCatcher.Message2
    Me.RaiseMessage(What, What2)
  End Sub

  Private Sub mobjMessageCatcher_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjMessageCatcher.Message3
    Me.RaiseMessage(What, What2, What3)
  End Sub

  Private Sub mobjMessageCatcher_Warning(ByVal Message As String) Handles mobjMessageCatcher.Warning
    Me.RaiseWarning(Message)
  End Sub


#End Region


#Region " DataDeskFileProxy "


  ''' <summary>
  ''' Lazily creates the Sprocket on first access. Inside this class it is used only to build the
  ''' stored procedure for .wwdsp files.
  ''' </summary>
  Private ReadOnly Property Sprocket() As Sprocket Implements Extended.Sprocket
    Get
      Try
        If Me.mobjSprocket Is Nothing Then Me.mobjSprocket = New Sprocket
        Return Me.mobjSprocket
      Catch ex As Exception
        Me.RaiseException(ex)
        Return Nothing
      End Try
    End Get
  End Property

  ''' <summary>
  ''' The chosen files run right away, before the count is returned. If the dialog is cancelled,
  ''' FileNames is an empty array, so nothing runs and 0 is returned. After a caught exception the
  ''' result is also 0.
  ''' </summary>
  Private Function OpenFileDialog() As Integer Implements DataDeskFileProxy.OpenFileDialog
    Try
      Dim objOpenFileDialog As New System.Windows.Forms.OpenFileDialog
      objOpenFileDialog.Multiselect = True
      objOpenFileDialog.Title = "Execute AlbeMex Desk File(s)"
      objOpenFileDialog.InitialDirectory = System.Environment.CurrentDirectory
      objOpenFileDialog.Filter = "AlbeMex Query (*.wwdq)|*.wwdq|AlbeMex Stored Procedure (*.wwdsp)|*.wwdsp"
      ' The filter index is 1-based, so the query filter is selected first.
      objOpenFileDialog.FilterIndex = 1
      objOpenFileDialog.CheckFileExists = True
      objOpenFileDialog.ShowDialog()
      Me.Execute(objOpenFileDialog.FileNames)
      Debug.Write("Open Files Length: " & objOpenFileDialog.FileNames.Length.ToString() & ControlChars.CrLf)
      Return objOpenFileDialog.FileNames.Length
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Function

  ''' <summary>
  ''' Cancel is checked only before a file starts, so the file in progress always finishes. For
  ''' example, with three files and Cancel called during the second, the second completes,
  ''' EndExecute fires, and the third is skipped.
  ''' </summary>
  Private Sub Execute(ByVal DataDeskSprocOrQueryPathFileNames() As String) Implements DataDeskFileProxy.Execute
    Try
      mbooCancel = False
      If Not DataDeskSprocOrQueryPathFileNames Is Nothing Then
        Dim Name As String
        For Each Name In DataDeskSprocOrQueryPathFileNames
          If mbooCancel = True Then
            Exit Sub
          End If
          RaiseEvent BeginExecute()
          Me.Execute(Name)
          RaiseEvent EndExecute()
        Next
      End If
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub

  Private Sub Execute(ByVal DataDeskSprocOrQueryPathFileName As String) Implements DataDeskFileProxy.Execute
    Try
      ' Dispatch uses a substring match, not the extension. A name such as "a.wwdq.bak" is treated
      ' as a query. Query is tested first, and ".wwdsp" does not contain ".wwdq", so the two cases
      ' never overlap.
      If InStr(DataDeskSprocOrQueryPathFileName, ".wwdq") > 0 Then

        Dim WWDDeskFile As NetzFrame.Data.HardDrive.InitZFile
        WWDDeskFile = New NetzFrame.Data.HardDrive.InitZFile(DataDeskSprocOrQueryPathFileName, False)
        WWDDeskFile.Open(NetzFrame.Data.HardDrive.FileOpenMode.Read)
        ' The query text and the key are read from the QueryForm section under keys named after
        ' form controls.
        Dim Query As String = WWDDeskFile.Str("QueryForm", "EditRichTextBox1.Text")
        ' A blank query or key is reported as Information and the file is skipped. Exit Sub also
        ' skips the final "OK" message.
        If Query = "" Then
          Me.RaiseException("No query to execute.", ExceptionType.Information)
          Exit Sub
        End If
        Dim WWDKey As String = WWDDeskFile.Str("QueryForm", "TextBox1.Text")
        If WWDKey = "" Then
          Me.RaiseException("No AlbeMex Key to query.", ExceptionType.Information)
          Exit Sub
        End If

        ' The index defaults to 0 when the key is missing. Index 0 executes with no result event,
        ' and 1 to 5 map to table, set, identity, rows affected and scalar. Any other value
        ' throws, and the outer catch reports it.
        Select Case WWDDeskFile.Int("QueryForm", "DataReturnTypeComboBox1.SelectedIndex", 0)
          Case 0
            Me.Execute(Query, WWDKey)
          Case 1
            RaiseEvent DataTableReturn(Me.ExecuteForDataTable(Query, WWDKey))
          Case 2
            RaiseEvent DataSetReturn(Me.ExecuteForDataSet(Query, WWDKey))
          Case 3
            RaiseEvent IdentityReturn(Me.ExecuteForIdentity(Query, WWDKey))
          Case 4
            RaiseEvent RowsAffectedReturn(Me.ExecuteForRowsAffected(Query, WWDKey))
          Case 5
            RaiseEvent ScalarValueReturn(Me.ExecuteForScalarValue(Query, WWDKey))
          Case Else
            Throw New Exception("ReturnType case error.")
        End Select

      ElseIf InStr(DataDeskSprocOrQueryPathFileName, ".wwdsp") > 0 Then ' Desk File

        Dim WWDDeskFile As NetzFrame.Data.HardDrive.InitZFile
        WWDDeskFile = New NetzFrame.Data.HardDrive.InitZFile(DataDeskSprocOrQueryPathFileName, False)
        WWDDeskFile.Open(NetzFrame.Data.HardDrive.FileOpenMode.Read)
        Dim StoredProcedureName As String = WWDDeskFile.Str("StoredProcedureForm", "TextBox1.Text")
        If StoredProcedureName = "" Then
          Me.RaiseException("Storedprocedure name blank.", ExceptionType.Information)
          Exit Sub
        End If
        Dim WWDKey As String = WWDDeskFile.Str("StoredProcedureForm", "TextBox2.Text")
        If WWDKey = "" Then
          Me.RaiseException("AlbeMex Key blank.", ExceptionType.Information)
          Exit Sub
        End If
        ' The server is pinged with the key before anything is built. If the remote object was
        ' never opened, this fails and the file ends with a "Not connected" warning.
        Dim Ping As NetzFrame.Data.base.Objects.Ping = Me.CanConnect(WWDKey, True)
        If Ping.Connection_Succeeded Then

          Dim DataTable As DataTable
          ' Parameters come from the CurrentSPparams section, sorted by type. When that section is
          ' empty, DataTable stays Nothing and BuildSproc receives Nothing.
          Dim cortexGamma As NetzFrame.Data.Memory.Cortex = WWDDeskFile.SectionCortex("CurrentSPparams", NetzFrame.Data.Memory.Cortex.SortType.Type)
          If cortexGamma.Count <> 0 Then
            Dim objParamsTable As New NetzFrame.Data.base.Objects.ParamsDataTable
            DataTable = objParamsTable.LoadParams(cortexGamma)
          Else
            RaiseMessage("No stored procedure parameters in file.")
          End If

          Dim StoredProcedure As NetzFrame.Data.base.Objects.StoredProcedure
          StoredProcedure = Me.Sprocket.BuildSproc(StoredProcedureName, DataTable, Ping.DatabaseProductType)

          ' Only indexes 0 to 2 are valid for stored procedures, covering plain, table and set
          ' results.
          Dim intRtnType As Integer = WWDDeskFile.Int("StoredProcedureForm", "DataReturnTypeComboBox1.SelectedIndex", 0)

          Select Case intRtnType
            Case 0
              Dim objStoredProcedureReturns As AlbeMex.User.Com.StoredProcedureReturns
              ' This path calls the remote object directly rather than the public Execute. It
              ' therefore raises the "2" events and not the public ones, and it raises them even
              ' when a value is Nothing.
              objStoredProcedureReturns = Me.mobjRemoServer.Execute(StoredProcedure, WWDKey, Me.mobjPrintMessageWrapper)
              RaiseEvent StoredProcedureOutputs2(objStoredProcedureReturns.RtnSprocOutputs)
              RaiseEvent StoredProcedureReturn2(objStoredProcedureReturns.RtnSprocReturned)
            Case 1
              Dim StoredProcedureReturnsWithDataTable As AlbeMex.User.Com.StoredProcedureReturnsWithDataTable
              StoredProcedureReturnsWithDataTable = Me.mobjRemoServer.ExecuteForDataTable(StoredProcedure, WWDKey, Me.mobjPrintMessageWrapper)
              ' For table and set results, the data event fires before the outputs and return
              ' value events.
              RaiseEvent DataTableReturn(StoredProcedureReturnsWithDataTable.RtnDataTable)
              RaiseEvent StoredProcedureOutputs2(StoredProcedureReturnsWithDataTable.RtnSprocOutputs)
              RaiseEvent StoredProcedureReturn2(StoredProcedureReturnsWithDataTable.RtnSprocReturned)
            Case 2
              Dim StoredProcedureReturnsWithDataSet As AlbeMex.User.Com.StoredProcedureReturnsWithDataSet
              StoredProcedureReturnsWithDataSet = Me.mobjRemoServer.ExecuteForDataSet(StoredProcedure, WWDKey, Me.mobjPrintMessageWrapper)
              RaiseEvent DataSetReturn(StoredProcedureReturnsWithDataSet.RtnDataSet)
              RaiseEvent StoredProcedureOutputs2(StoredProcedureReturnsWithDataSet.RtnSprocOutputs)
              RaiseEvent StoredProcedureReturn2(StoredProcedureReturnsWithDataSet.RtnSprocReturned)
            Case Else
              Throw New Exception("ReturnType case error.")
          End Select
        Else
          Me.RaiseException("Not connected to AlbeMex.", ExceptionType.Warning)
          Exit Sub
        End If
      Else
        ' A name with neither marker throws, and the catch below reports it through
        ' RaiseException.
        Throw New Exception("DataDeskSprocOrQueryPathFileName error.")
      End If

      ' Reached only when the file ran without an early exit or a thrown exception. The query
      ' methods catch remote errors themselves, so "OK" can follow a remote failure that was
      ' already reported through the catcher.
      Me.RaiseMessage("OK")
    Catch ex As Exception
      Me.RaiseException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Only sets the flag. It takes effect at the next file boundary of a running batch and has no
  ''' effect on a single-file Execute.
  ''' </summary>
  Private Sub Cancel() Implements DataDeskFileProxy.Cancel
    mbooCancel = True
  End Sub


#End Region


#End Region
#End Region


End Class
