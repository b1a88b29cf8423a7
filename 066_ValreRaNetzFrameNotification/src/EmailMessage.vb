' Holds one email message, either composed for sending or received from a server, together with
' its attachments, its delivery notification choices and the logon used to reach a mail server,
' and hands out SQL Server stored procedures for storing it. Address setters pass text through
' Eaf, which reduces display forms such as a quoted name followed by an angle-bracketed address to
' the bare address. The four database methods all go through GetSproc, which reuses one procedure
' object per name for this message, shares parameter sets across all messages in the process, and
' runs SprocVals before returning. Logon carries the server settings and owns a Security that
' holds the user name and password. HasNeededValues passes only when the addresses, the logon and
' its security are all filled in. Attachments and DeliveryNotificationOptions are lists that can
' be built from delimited text and written out as delimited text.
Imports System.Collections.Concurrent
Imports System.Text
Imports ValreRa.NetzFrame.Containers
Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Base
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Exceptions
Imports ValreRa.NetzFrame.Security
Imports ValreRa.NetzFrame.Syztem

''' <remarks>http://msdn.microsoft.com/en-us/library/system.net.mail.deliverynotificationoptions(v=vs.110).aspx</remarks>
<Serializable(), CLSCompliant(False)>
Partial Public NotInheritable Class EmailMessage
  Implements Base.IMssqlcrud, INeededValues, IDisposable
#Region "Members"
  Private mbooTest As Boolean = False
  <Serializable()>
  Public Enum OperationStatus As Integer
    None = 0
    Incoming = 1
    Outgoing = 2
    Read = 3
    Draft = 4
    FollowUp = 5
    Sent = 6
    ' The names that Email2 gives to a message being sent and to one received.
    Start = Outgoing
    Receive = Incoming
  End Enum
  ''' <summary>
  ''' Defaults to None and changes only through the OperationStatus constructor and the
  ''' OperationStattus property.
  ''' </summary>
  Private menumOperationStatus As OperationStatus = OperationStatus.None
  Private mstrAddressTo As String = String.Empty
  ''' <summary>
  ''' Unlike the other address fields, this one is stored exactly as given, because its setter skips
  ''' Eaf.
  ''' </summary>
  Private mstrAddressToX As String = String.Empty
  Private mstrAddressFrom As String = String.Empty
  Private mstrSubject As String = String.Empty
  Private mstrBody As String = String.Empty
  Private menumPriority As System.Net.Mail.MailPriority = Net.Mail.MailPriority.Normal
  Private mbooIsBodyHtml As Boolean = False
  Private mobjLogon As Logon
  ''' <summary>
  ''' Per-message cache of procedures keyed by name, so repeated Selex, Insert, Update or Delete
  ''' calls on the same message return the same procedure object.
  ''' </summary>
  Private ReadOnly mSprocTable As New SprocTable()
  ''' <summary>
  ''' Shared by all messages; GetSproc fills one parameter set per procedure name from the server.
  ''' </summary>
  Private Shared ReadOnly mSprocParams As New ConcurrentDictionary(Of String, ISqlServerParams)()
  Private mstrReceived As String = String.Empty
  Private mstrSize As String = String.Empty
  Private mintUid As Long = 0
  Private mstrInReplyTo As String = String.Empty
  Private mstrCCs() As String = Nothing
  Private mstrBcCs() As String = Nothing
  Private mstrInternalDate As String = String.Empty
  ''' <summary>
  ''' Defaults to the local time at which this object was built, not to a sent or received time.
  ''' </summary>
  Private mdteDatee As DateTime = DateTime.Now
  Private mstrIspMessageIdent As String = String.Empty
  Private mstrReplyTos() As String = Nothing
  Private mstrSender As String = String.Empty
  Private mstrRfc822Header As String = String.Empty
  Private mobjAttachments As Attachments = Nothing
  Private menuDeliveryNotificationOptions As DeliveryNotificationOptions = Nothing
#End Region

  ''' <summary>
  ''' Splits on ';' without trimming or dropping blanks, so "OnFailure;;Delay" gives three entries
  ''' with an empty one in the middle. Null or empty input returns Nothing, not an empty array.
  ''' </summary>
  Public Shared Function Parse(inString As String) As String()
    If inString Is Nothing OrElse inString = String.Empty Then Return Nothing
    Dim lamstr As String() = inString.Split(";")
    Debug.WriteLine("Strings count: " + lamstr.GetUpperBound(0).ToString())
    Return lamstr
  End Function

  ''' <summary>
  ''' Disposes each attachment, which closes any stream it holds. The list keeps its entries, and a
  ''' message without attachments does nothing here.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    If mobjAttachments IsNot Nothing Then
      For Each lobjAttachment As Attachment In mobjAttachments
        lobjAttachment.Dispose()
      Next
    End If
  End Sub

#Region "Constructors"

  Public Sub New() 'Necessary
  End Sub

  Public Sub New(logonn As Logon)
    mobjLogon = logonn
  End Sub

  ''' <summary>
  ''' Assigns the values as given; addressFrom is not passed through Eaf here, unlike when it goes
  ''' through the AddressFrom setter.
  ''' </summary>
  Public Sub New(addressFrom As String, subject As String, received As String, size As String, ByVal uid As Long)
    mstrAddressFrom = addressFrom
    mstrSubject = subject
    mstrReceived = received
    mstrSize = size
    mintUid = uid
  End Sub

  Public Sub New(uid As Long)
    mintUid = uid
  End Sub

  Public Sub New(operationStattus As OperationStatus)
    menumOperationStatus = operationStattus
  End Sub

  ''' <summary>
  ''' The attachments list is kept by reference, so disposing this message also disposes those
  ''' attachments.
  ''' </summary>
  Public Sub New(addressTo As String, addressFrom As String, subject As String, body As String, priority As Net.Mail.MailPriority, attachments As Attachments, Optional isBodyHtml As Boolean = False)
    mstrAddressTo = addressTo
    mstrAddressFrom = addressFrom
    mstrSubject = subject
    mstrBody = body
    menumPriority = priority
    mobjAttachments = attachments
    mbooIsBodyHtml = isBodyHtml
  End Sub

  <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")>
  Public Property Attachmentz() As Attachments
    Get
      ' Created on first read, so callers can add through the property without a null check,
      ' whereas ClearAttachments leaves a Nothing list as it is.
      If mobjAttachments Is Nothing Then mobjAttachments = New Attachments()
      Return mobjAttachments
    End Get
    Set(value As Attachments)
      mobjAttachments = value
    End Set
  End Property
  ''' <summary>
      ''' http://msdn.microsoft.com/en-us/library/ee332365.aspx#Examples
      ''' </summary>
      ''' <param name="attachement"></param>
  Public Sub Add(attachement As Attachment)
    ' Uses the same lazy creation as the Attachmentz getter, so the first Add works on a message
    ' built without attachments.
    If mobjAttachments Is Nothing Then mobjAttachments = New Attachments()
    mobjAttachments.Add(attachement)
  End Sub

  Public Sub ClearAttachments()
    If mobjAttachments IsNot Nothing Then mobjAttachments.Clear()
  End Sub

  <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")>
  Public Property DeliveryNotificationOptionz() As DeliveryNotificationOptions
    Get
      ' Lazily created like the attachments list, so this getter never returns Nothing even while
      ' the field is still Nothing.
      If menuDeliveryNotificationOptions Is Nothing Then menuDeliveryNotificationOptions = New DeliveryNotificationOptions()
      Return menuDeliveryNotificationOptions
    End Get
    Set(value As DeliveryNotificationOptions)
      menuDeliveryNotificationOptions = value
    End Set
  End Property

  ''' <summary>
  ''' Appends one flag value as its own list entry; entries are not combined, so adding the same
  ''' value twice keeps both.
  ''' </summary>
  Public Sub Add(ByVal deliveryNotificationOption As Net.Mail.DeliveryNotificationOptions)
    If menuDeliveryNotificationOptions Is Nothing Then menuDeliveryNotificationOptions = New DeliveryNotificationOptions()
    menuDeliveryNotificationOptions.Add(deliveryNotificationOption)
  End Sub

  Public Sub ClearDeliveryNotificationOptions()
    If menuDeliveryNotificationOptions IsNot Nothing Then menuDeliveryNotificationOptions.Clear()
  End Sub

  Private Function HasNeededValues() As Boolean Implements INeededValues.HasNeededValues
    ' Checks this message's addresses first, then the logon's server check, then the logon's
    ' Security. A missing logon stops the check before either cast runs, and because the field is
    ' read directly rather than through Logonn, a message whose logon was never set fails.
    If mstrAddressTo = String.Empty OrElse mstrAddressFrom = String.Empty OrElse mobjLogon Is Nothing OrElse Not DirectCast(mobjLogon, INeededValues).HasNeededValues() OrElse Not DirectCast(mobjLogon.Security, INeededValues).HasNeededValues() Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Returns a fresh empty list on each read, since this message lists no values of its own.
  ''' </summary>
  Private ReadOnly Property NeededValuesAre() As NameValuePairList Implements INeededValues.NeededValuesAre
    Get
      Dim vList As New NameValuePairList()
      Return vList
    End Get
  End Property

  Public Sub New(test As Boolean)
    mbooTest = test
  End Sub

  Public Sub New(addressTo As String)
    mstrAddressTo = addressTo
  End Sub

  Public Sub New(addressTo As String, addressFrom As String)
    mstrAddressTo = addressTo
    mstrAddressFrom = addressFrom
  End Sub

  Public Sub New(addressTo As String, addressFrom As String, subject As String)
    mstrAddressTo = addressTo
    mstrAddressFrom = addressFrom
    mstrSubject = subject
  End Sub

  Public Sub New(addressTo As String, addressFrom As String, subject As String, body As String)
    mstrAddressTo = addressTo
    mstrAddressFrom = addressFrom
    mstrSubject = subject
    mstrBody = body
  End Sub

  Public Sub New(addressTo As String, addressFrom As String, subject As String, body As String, priority As Net.Mail.MailPriority)
    mstrAddressTo = addressTo
    mstrAddressFrom = addressFrom
    mstrSubject = subject
    mstrBody = body
    menumPriority = priority
  End Sub

#End Region

#Region "Properties"

  Public Property Tesst As Boolean
    Get
      Return mbooTest
    End Get
    Set(value As Boolean)
      mbooTest = value
    End Set
  End Property

  Public Property OperationStattus As OperationStatus
    Get
      Return menumOperationStatus
    End Get
    Set(value As OperationStatus)
      menumOperationStatus = value
    End Set
  End Property

  Public Property Rfc822Header() As String
    Get
      Return mstrRfc822Header
    End Get
    Set(ByVal value As String)
      mstrRfc822Header = value
    End Set
  End Property

  <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")>
  Public Property ReplyTos() As String()
    Get
      Return mstrReplyTos
    End Get
    Set(value As String())
      mstrReplyTos = value
    End Set
  End Property

  Public ReadOnly Property ReplyTosDelimited() As String
    Get
      ' Nothing or an empty array gives an empty string.
      If mstrReplyTos Is Nothing OrElse mstrReplyTos.Length <= 0 Then Return String.Empty
      ' Filters each entry in place, so after this read ReplyTos returns the filtered addresses.
      ' An entry that Eaf cannot read becomes an empty string and still takes a slot.
      For x As Integer = 0 To mstrReplyTos.Length - 1
        mstrReplyTos(x) = Eaf(mstrReplyTos(x))
      Next
      Dim lamstr As String = Nothing
      ' StringZ.Delimit fills lamstr through its first argument, using ';' as the delimiter.
      StringZ.Delimit(lamstr, mstrReplyTos, ";"c)
      Return lamstr
    End Get
  End Property

  Public Property Sender As String
    Get
      Return mstrSender
    End Get
    Set(value As String)
      ' Stores the Eaf form, so a display form that fails the address check is kept as the bare
      ' address taken from inside its angle brackets.
      mstrSender = Eaf(value)
    End Set
  End Property

  Public Property IspMessageId As String
    Get
      Return mstrIspMessageIdent
    End Get
    Set(value As String)
      mstrIspMessageIdent = value
    End Set
  End Property

  Public Property InternalDate() As String
    Get
      Return mstrInternalDate
    End Get
    Set(value As String)
      mstrInternalDate = value
    End Set
  End Property

  Public Property Datee() As DateTime
    Get
      Return mdteDatee
    End Get
    Set(value As DateTime)
      mdteDatee = value
    End Set
  End Property

  Public ReadOnly Property Datee2() As String
    Get
      ' Uses the current culture's default DateTime format, so the text can differ between
      ' machines; any '#' characters are removed.
      Return mdteDatee.ToString().Replace("#", "")
    End Get
  End Property

  Public Property InReplyTo() As String
    Get
      Return mstrInReplyTo
    End Get
    Set(value As String)
      mstrInReplyTo = value
    End Set
  End Property

  <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")>
  Public Property CCs() As String()
    Get
      Return mstrCCs
    End Get
    Set(value As String())
      mstrCCs = value
    End Set
  End Property

  <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")>
  Public Property BcCs() As String()
    Get
      Return mstrBcCs
    End Get
    Set(value As String())
      mstrBcCs = value
    End Set
  End Property

  Public ReadOnly Property CCsDelimited() As String
    Get
      ' Uses the same in-place filtering and ';' joining as ReplyTosDelimited, so CCs afterwards
      ' holds the filtered entries.
      If mstrCCs Is Nothing OrElse mstrCCs.Length <= 0 Then Return String.Empty
      For x As Integer = 0 To mstrCCs.Length - 1
        mstrCCs(x) = Eaf(mstrCCs(x))
      Next
      Dim lamstr As String = Nothing
      StringZ.Delimit(lamstr, mstrCCs, ";"c)
      Return lamstr
    End Get
  End Property

  Public ReadOnly Property BcCsDelimited() As String
    Get
      ' Uses the same in-place filtering and joining as ReplyTosDelimited, applied to the blind
      ' copy list.
      If mstrBcCs Is Nothing OrElse mstrBcCs.Length <= 0 Then Return String.Empty
      For x As Integer = 0 To mstrBcCs.Length - 1
        mstrBcCs(x) = Eaf(mstrBcCs(x))
      Next
      Dim lamstr As String = Nothing
      StringZ.Delimit(lamstr, mstrBcCs, ";"c)
      Return lamstr
    End Get
  End Property

  Public Property AddressTo As String
    Get
      Return mstrAddressTo
    End Get
    Set(value As String)
      ' AddressFrom and Sender use the same filtering. A value that holds several addresses
      ' separated by ';' is filtered one address at a time.
      mstrAddressTo = Eaf(value)
    End Set
  End Property

  Public Property AddressToX As String
    Get
      Return mstrAddressToX
    End Get
    Set(value As String)
      mstrAddressToX = value
    End Set
  End Property

  Public Property AddressFrom As String
    Get
      Return mstrAddressFrom
    End Get
    Set(value As String)
      mstrAddressFrom = Eaf(value)
    End Set
  End Property

  Public Property Subject As String
    Get
      Return mstrSubject
    End Get
    Set(value As String)
      mstrSubject = value
    End Set
  End Property

  Public Property Received As String
    Get
      Return mstrReceived
    End Get
    Set(value As String)
      mstrReceived = value
    End Set
  End Property

  Public Property Size As String
    Get
      Return mstrSize
    End Get
    Set(value As String)
      mstrSize = value
    End Set
  End Property

  Public Property Uid As Long
    Get
      Return mintUid
    End Get
    Set(value As Long)
      mintUid = value
    End Set
  End Property

  Public Property Priority As Net.Mail.MailPriority
    Get
      Return menumPriority
    End Get
    Set(value As Net.Mail.MailPriority)
      menumPriority = value
    End Set
  End Property

  Public Property Body() As String
    Get
      Return mstrBody
    End Get
    Set(value As String)
      mstrBody = value
    End Set
  End Property

  Public Property IsBodyHtml As Boolean
    Get
      If Not mbooIsBodyHtml AndAlso mstrBody = Nothing AndAlso mstrBody = "" Then Return False
      ' Without the flag, the result rests on the body holding the exact lowercase "<html>",
      ' because the check is case-sensitive. A flag set to True through the setter is returned
      ' as is, and finding the tag also sets the flag.
      If mstrBody IsNot Nothing AndAlso mstrBody.Contains("<html>") Then
        mbooIsBodyHtml = True
        Return True
      End If
      Return mbooIsBodyHtml
    End Get
    Set(value As Boolean)
      mbooIsBodyHtml = value
    End Set
  End Property

  Public ReadOnly Property Logonn() As Logon
    Get
      ' Creates an empty Logon on first read. That logon still fails HasNeededValues until a
      ' server, a nonzero port and both credentials are set.
      If mobjLogon Is Nothing Then mobjLogon = New Logon()
      Return mobjLogon
    End Get
  End Property

#End Region
  ''' <summary>
      ''' Select Base Class IMssqlCRUD interface method from string provided and return it.  This database table has four methods and each calls this method to returns its ISqlServerStoredProc object.
      ''' </summary>
      ''' <param name="sqLserver"></param>
      ''' <returns>ISqlServerStoredProc</returns>
      ''' <remarks>This method calls its helper method GetSproc which does some actual work and then it is returned from there to this method and this method returns it.</remarks>
  Public Function Selex(ByVal sqLserver As IMssqlServer) As ISqlServerStoredProcedure Implements IMssqlcrud.Selex
    Dim lamobjSproc As ISqlServerStoredProcedure = Nothing
    ' The procedure name is also the key in both caches, so each of the four CRUD methods gets its
    ' own cached procedure.
    GetSproc(sqLserver, "SQEmail.GetEmailMessages", lamobjSproc)
    Return lamobjSproc
  End Function

  Public Function Delete(ByVal sqLserver As IMssqlServer) As ISqlServerStoredProcedure Implements IMssqlcrud.Delete
    Dim lamobjSproc As ISqlServerStoredProcedure = Nothing
    GetSproc(sqLserver, "SQEmail.DeleteEmailMessage", lamobjSproc)
    Return lamobjSproc
  End Function

  Public Function Insert(ByVal sqLserver As IMssqlServer) As ISqlServerStoredProcedure Implements IMssqlcrud.Insert
    Dim lamobjSproc As ISqlServerStoredProcedure = Nothing
    GetSproc(sqLserver, "SQEmail.InsertEmailMessage", lamobjSproc)
    Return lamobjSproc
  End Function

  Public Function Update(ByVal sqLserver As IMssqlServer) As ISqlServerStoredProcedure Implements IMssqlcrud.Update
    Dim lamobjSproc As ISqlServerStoredProcedure = Nothing
    GetSproc(sqLserver, "SQEmail.UpdateEmailMessage", lamobjSproc)
    Return lamobjSproc
  End Function
  ''' <summary>
      ''' Get the stored procedure object, assign the values of the object to its parameters and then return the stored procedure object.
      ''' </summary>
      ''' <param name="sqLserver">The sql server object</param>
      ''' <param name="sprocName">The name of the stored procedures</param>
      ''' <param name="sproc">Returns the stored procedure object</param>
      ''' <remarks> If this stored procedure has already been run then it is retreved in the SProcTable collection and used.
      ''' If this stored procedure has not been run then it is created, its parameters are enumerated from the server or copied
      ''' from the cached parameters, and it is added to the SProcTable collection.
      ''' Then it is passed to the SprocVals method which assigns the current values of this object, and it is returned as the sproc argument.</remarks>
  Public Sub GetSproc(ByRef sqLserver As IMssqlServer, sprocName As String, ByRef sproc As ISqlServerStoredProcedure) Implements IMssqlcrud.GetSproc
    Dim lamobjSproc As ISqlServerStoredProcedure = Nothing
    ' A hit in this message's table skips building and parameter lookup entirely; SprocVals still
    ' runs on it below.
    Dim lammissing As Boolean = Not mSprocTable.TryGetValue(sprocName, lamobjSproc)
    If lammissing Then
      lamobjSproc = New StoredProcedure(sprocName)
      ' The first procedure built with a given name anywhere in the process asks the server for
      ' its parameters, and they are kept per name. Every later new procedure with that name
      ' takes its parameters from that set through C.Lone without asking the server.
      Dim lamobjParams As ISqlServerParams = Nothing
      If Not mSprocParams.TryGetValue(sprocName, lamobjParams) Then
        ' Asks the server for the parameter list and keeps this procedure's own list as the shared
        ' set. If two callers miss at the same time, both ask the server and TryAdd keeps
        ' whichever set arrives first.
        sqLserver.AddStoredProcedureParams(lamobjSproc)
        mSprocParams.TryAdd(sprocName, lamobjSproc.Parameters)
      Else
        lamobjSproc.Parameters = C.Lone(Of ISqlServerParams)(lamobjParams)
      End If
      ' TryAdd does nothing when the key is already present, so an existing entry is never
      ' replaced.
      mSprocTable.TryAdd(lamobjSproc.Name, lamobjSproc)
    End If
    ' Runs on new and cached procedures alike, on every call.
    SprocVals(lamobjSproc)
    sproc = lamobjSproc
  End Sub

  ''' <summary>
  ''' Maps the framework priority to a number where a smaller value is more urgent: High gives 1,
  ''' Low gives 2 and Normal gives 3. Any other value, such as an undefined integer cast to the
  ''' enum, throws AppException.
  ''' </summary>
  Private Shared Function PriorityConv(ByVal e As Net.Mail.MailPriority) As Integer
    Select Case e
      Case Net.Mail.MailPriority.Normal
        Return 3
      Case Net.Mail.MailPriority.Low
        Return 2
      Case Net.Mail.MailPriority.High
        Return 1
      Case Else
        Throw New AppException("PriorityConv(e As MailPriority) As Integer case error.")
    End Select
  End Function

  ''' <summary>
  ''' Reduces free text to an email address. Text that passes the address check comes back
  ''' unchanged; text containing '&lt;' yields the part after the first '&lt;', with '&gt;' and
  ''' double quotes removed and spaces trimmed; anything else yields an empty string. Nothing stays
  ''' Nothing.
  ''' </summary>
  Public Shared Function Eaf(ByVal s As String) As String
    Try
      If s Is Nothing Then Return Nothing
      If s.IndexOf(";", StringComparison.Ordinal) > -1 Then
        Dim lamstrings = s.Split(";")
        Dim lamstr As New StringBuilder()
        For Each lamstring As String In lamstrings
          lamstr.Append(Eaf(lamstring) & ";")
        Next
        Return lamstr.ToString().TrimEnd(";")
      End If
      Dim lamchk = New Validation.Check().EmailAddress(s)
      If lamchk.succeeded Then Return s
      If s.IndexOf("<", StringComparison.Ordinal) > -1 Then
        Return s.ToString().Replace("<Post@>", "").Split("<")(1).Replace(">", "").Replace("""", "").Trim() 'http://stackoverflow.com/questions/4205990/regex-replace-free-text-email-addresses-from-a-string
      End If
      Return ""
    Catch ex As Exception
      ' Any failure, including one from the recursive calls, is written to the debug output and
      ' rethrown unchanged.
      Debug.WriteLine("eaf(ByRef s As String) error: " + ex.Message)
      Throw
    End Try
  End Function

#Region "Attachments"
  <Serializable()>
  Public NotInheritable Class Attachment
    Implements IDisposable
    Private mstrPathFileName As String = String.Empty
    Private mstrName As String = String.Empty
    ''' <summary>
    ''' Optional content stream owned by the attachment; Dispose closes it, and ReadFromFile
    ''' replaces it.
    ''' </summary>
    Private mobjContents As IO.Stream = Nothing
    Private Sub New()
    End Sub
    Public Sub New(pathFileName As String, name As String)
      mstrPathFileName = pathFileName
      mstrName = name
    End Sub
    ''' <summary>
    ''' The given stream becomes owned here, so disposing this attachment closes it.
    ''' </summary>
    Public Sub New(pathFileName As String, name As String, contents As IO.Stream)
      mstrPathFileName = pathFileName
      mstrName = name
      mobjContents = contents
    End Sub
    Public ReadOnly Property MimeContentType() As Net.Mime.ContentType
      Get
        ' Worked out from the path on each read, with nothing cached.
        Return Mime.Content.Type(mstrPathFileName)
      End Get
    End Property
    Public Function WriteToFile() As Boolean
      ' Returns False without touching the disk when no stream is held.
      If mobjContents Is Nothing Then Return False
      ' File.Create replaces any existing file at the path, and the stream is then copied in
      ' 4096-byte blocks.
      Using lamobjFile As IO.FileStream = IO.File.Create(mstrPathFileName)
        LumiSoft.Net.Net_Utils.StreamCopy(mobjContents, lamobjFile, 4096)
      End Using
      ' The file was just created, so this check normally passes; an exception during the create
      ' or the copy propagates instead of returning False.
      If IO.File.Exists(mstrPathFileName) Then
        Debug.WriteLine("EmailMessage attachment written: " + mstrPathFileName)
        Return True
      End If
      Debug.WriteLine("EmailMessage attachment write failure: " + mstrPathFileName)
      Return False
    End Function
    Public Function ReadFromFile() As Boolean
      ' The stream stays open until Dispose. This constructor shares the file for reading only,
      ' so writing to the same path fails until then. A missing file throws, and an empty file
      ' returns False but its stream is still kept. Any previous stream is disposed once the
      ' new one is open.
      Dim lamobjPrevious As IO.Stream = mobjContents
      mobjContents = New IO.FileStream(mstrPathFileName, IO.FileMode.Open, IO.FileAccess.Read)
      If lamobjPrevious IsNot Nothing Then lamobjPrevious.Dispose()
      If mobjContents.Length > 0 Then Return True
      Return False
    End Function
    Public Property PathFileName() As String
      Get
        Return mstrPathFileName
      End Get
      Set(value As String)
        mstrPathFileName = value
      End Set
    End Property
    Public Property Name() As String
      Get
        Return mstrName
      End Get
      Set(value As String)
        mstrName = value
      End Set
    End Property
    Public Overrides Function ToString() As String
      ' Gives the path|name form that Attachments.ToString joins with '*'.
      Return mstrPathFileName + "|" + mstrName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      If mobjContents IsNot Nothing Then mobjContents.Dispose()
    End Sub
  End Class

  <Serializable()>
  Public NotInheritable Class Attachments
    Inherits List(Of Attachment)
    Private ReadOnly mobjStringBuilder As StringBuilder

    Public Sub New()
      mobjStringBuilder = New StringBuilder
    End Sub

    Public Overrides Function ToString() As String
      ' Cleared first, so each call starts from an empty builder.
      mobjStringBuilder.Clear()
      For Each lobjAttachment As Attachment In Me
        mobjStringBuilder.Append(lobjAttachment.ToString() + "*")
      Next
      ' TrimEnd removes every trailing '*', including any at the end of the last name. Two
      ' attachments give c:\a.txt|a*c:\b.txt|b.
      Return mobjStringBuilder.ToString.TrimEnd("*")
    End Function

    Public Shared Function Parse(instring As String, Optional ByVal protocol As Byte = 0) As Attachments
      ' Null or empty input gives Nothing; a protocol other than 0 or 1 gives an empty list.
      If instring Is Nothing OrElse instring = String.Empty Then Return Nothing
      Dim lamobjattachments As New Attachments()
      Dim lamstrs() As String
      Select Case protocol
        Case 0
          ' Protocol 0 reads (path|name) groups. "(c:\a.txt|a)(c:\b.txt|b)" splits at ')' into
          ' "(c:\a.txt|a", "(c:\b.txt|b" and a trailing empty part.
          Dim lamparts As String() = instring.Split(")")
          ' TakeWhile stops at the first empty part, so anything after two ')' in a row is
          ' ignored; the '(' is stripped only from the parts kept.
          Dim lamvals As IEnumerable(Of String) = lamparts.TakeWhile(Function(lstrItem1) lstrItem1 <> "").Select(Function(lstrItem1) lstrItem1.Replace("(", ""))
          For Each lamval As String In lamvals
            ' A part without '|' has no second element, and reading it throws
            ' IndexOutOfRangeException.
            lamstrs = lamval.Split("|")
            lamobjattachments.Add(New Attachment(lamstrs(0), lamstrs(1)))
          Next
        Case 1
          Dim items As String = ""
          ' Protocol 1 passes the input to StringZz.Split with '\' and the left mode. A zero
          ' result counts as success, making the whole input the path and items the name; any
          ' other result throws AppException.
          If StringZz.Split(StringZz.SplitMode.left, "\"c, C.Lone(Of String)(instring), items) = 0 Then
            lamobjattachments.Add(New Attachment(instring, items))
          Else
            Throw New AppException("StringZZ.Split return error.")
          End If
      End Select
      Return lamobjattachments
    End Function

    Public Function WriteToFile() As Boolean
      ' All stops at the first attachment that returns False, so later ones are not written; an
      ' empty list returns True.
      Return Me.All(Function(lobjAttachment) lobjAttachment.WriteToFile())
    End Function
  End Class
#End Region

#Region "Notification Options"

  <Serializable()>
  Public NotInheritable Class DeliveryNotificationOptions
    Inherits List(Of Net.Mail.DeliveryNotificationOptions)
    Private ReadOnly mobjStringBuilder As StringBuilder
    Public Sub New()
      mobjStringBuilder = New StringBuilder
    End Sub
    Public Shared Function Parse(inString As String) As DeliveryNotificationOptions
      If inString Is Nothing OrElse inString = String.Empty Then Return Nothing
      ' Each ';'-separated name becomes one entry, so "OnFailure;Delay" gives OnFailure and Delay,
      ' the same text ToString produces. A blank entry, such as the one left by a trailing ';',
      ' reaches Convert and throws.
      Dim lamstrCollection As String() = EmailMessage.Parse(inString)
      Dim lamlst As New DeliveryNotificationOptions()
      lamlst.AddRange(From lamstr As String In lamstrCollection Select Convert(lamstr))
      Return lamlst
    End Function
    Private Shared Function Convert(ByVal inString As String) As Net.Mail.DeliveryNotificationOptions
      ' Matches enum names exactly and case-sensitively, so "onfailure" or the text of a combined
      ' flag value throws AppException.
      Select Case inString
        Case Net.Mail.DeliveryNotificationOptions.None.ToString
          Return Net.Mail.DeliveryNotificationOptions.None
        Case Net.Mail.DeliveryNotificationOptions.Delay.ToString
          Return Net.Mail.DeliveryNotificationOptions.Delay
        Case Net.Mail.DeliveryNotificationOptions.Never.ToString
          Return Net.Mail.DeliveryNotificationOptions.Never
        Case Net.Mail.DeliveryNotificationOptions.OnFailure.ToString
          Return Net.Mail.DeliveryNotificationOptions.OnFailure
        Case Net.Mail.DeliveryNotificationOptions.OnSuccess.ToString
          Return Net.Mail.DeliveryNotificationOptions.OnSuccess
        Case Else
          Throw New AppException("Convert(InString As String) As Mail.DeliveryNotificationOptions case error.")
      End Select
    End Function
    Public Overrides Function ToString() As String
      mobjStringBuilder.Clear()
      For Each lam As Net.Mail.DeliveryNotificationOptions In Me
        mobjStringBuilder.Append(lam.ToString() & ";")
      Next
      Return mobjStringBuilder.ToString.TrimEnd(";")
    End Function
  End Class

#End Region

#Region "Logon"
  <Serializable(), CLSCompliant(False)>
  Public NotInheritable Class Security
    Implements INeededValues

#Region "Members: Constructor(s)"

    Private mstrUserName As String = String.Empty
    Private mstrPassword As String = String.Empty
    ''' <summary>
    ''' Records whether mstrPassword holds encrypted text; only the three-argument AddCredentials
    ''' sets it.
    ''' </summary>
    Private mbooPasswordIsEncrypted As Boolean = False
    Private mobjCredentials As Net.ICredentialsByHost

    Public Sub New()
    End Sub

    Public Sub New(userName As String, passWord As String)
      mstrUserName = userName
      mstrPassword = passWord
    End Sub

#End Region

    Public ReadOnly Property UserName() As String
      Get
        Return mstrUserName
      End Get
    End Property

    Public ReadOnly Property Password(encrypted As Boolean) As String
      Get
        ' With encrypted True and a plain stored password, encrypts it on every read without
        ' storing the result. Otherwise the stored text comes back as is, whether or not it is
        ' encrypted.
        If encrypted AndAlso Not mbooPasswordIsEncrypted Then Return Encryption.AlgorithmForText.Encrypt(mstrPassword, Nothing)
        Return mstrPassword
      End Get
    End Property

    ''' <summary>
    ''' Applies the same rule as the public HasNeededValues, reached here through the interface.
    ''' </summary>
    Private Function NeededValuesHas() As Boolean Implements INeededValues.HasNeededValues
      If mstrUserName = String.Empty OrElse mstrPassword = String.Empty Then Return False
      Return True
    End Function

    Private ReadOnly Property NeededValuesAre() As NameValuePairList Implements INeededValues.NeededValuesAre
      Get
        Dim vList As New NameValuePairList()
        vList.Add(New NameValuePair("UserName", mstrUserName))
        vList.Add(New NameValuePair("Password", mstrPassword))
        Return vList
      End Get
    End Property

    Public ReadOnly Property Credentials() As Net.ICredentialsByHost
      Get
        ' Built on first read from the stored password and then kept. Later changes reach it only
        ' through AddCredentials, which rebuilds it.
        If mobjCredentials Is Nothing Then mobjCredentials = New Net.NetworkCredential(mstrUserName, mstrPassword)
        Return mobjCredentials
      End Get
    End Property

    Public Function HasNeededValues() As Boolean
      If mstrUserName = String.Empty OrElse mstrPassword = String.Empty Then Return False
      Return True
    End Function

    Public Sub AddCredentials(pUserName As String, pPassWord As String)
      mstrUserName = pUserName
      mstrPassword = pPassWord
      mobjCredentials = New Net.NetworkCredential(mstrUserName, mstrPassword)
    End Sub

    Public Sub AddCredentials(pUserName As String, pPassword As String, encrypted As Boolean)
      mstrUserName = pUserName
      mstrPassword = pPassword
      mbooPasswordIsEncrypted = encrypted
      ' The stored password stays encrypted while the credential gets the decrypted text, so
      ' Password(True) later returns the stored form without encrypting it a second time.
      Dim lampw As String = If(mbooPasswordIsEncrypted, Encryption.AlgorithmForText.Decrypt(mstrPassword, Nothing), mstrPassword)
      mobjCredentials = New Net.NetworkCredential(mstrUserName, lampw)
    End Sub

    Public Overrides Function ToString() As String
      Return String.Format("UserName:{0};Password:{1}", mstrUserName, mstrPassword)
    End Function

  End Class

  <Serializable(), CLSCompliant(False)>
  Public NotInheritable Class Logon
    Implements INeededValues

    <Serializable()>
    Public Enum ServerType As Integer
      None = 0
      Smtp = 1
      Imap = 2
    End Enum

    <Serializable()>
    Public Enum OperationStatus As Integer
      None = 0
      Incoming = 1
      Outgoing = 2
      Read = 3
      Draft = 4
      FollowUp = 5
      Sent = 6
    End Enum

    Private mstrServer As String = String.Empty
    Private mintServerPort As Integer = 0
    Private mbooEnableSsL As Boolean = False
    Private menumServerType As ServerType = ServerType.None
    Private mobjSecurity As Security
    Private mstrKey As String = String.Empty
    ''' <summary>
    ''' Not serialized, so a deserialized Logon rebuilds this list on its next read.
    ''' </summary>
    <NonSerialized()>
    Private mobjNeededValues As NameValuePairList

    Private Function HasNeededValues() As Boolean Implements INeededValues.HasNeededValues
      ' A port of 0 counts as missing, because comparing an Integer with Nothing compares it with
      ' 0. Security is read from the field, so it is not created here.
      If mstrServer = String.Empty OrElse mintServerPort = Nothing OrElse mobjSecurity Is Nothing OrElse Not mobjSecurity.HasNeededValues Then Return False
      Return True
    End Function

    Private ReadOnly Property NeededValuesAre() As NameValuePairList Implements INeededValues.NeededValuesAre
      Get
        ' Built once and then returned as is, so server settings changed after the first read do
        ' not show up while the list still has entries.
        If mobjNeededValues Is Nothing OrElse mobjNeededValues.Count < 1 Then
          mobjNeededValues = New NameValuePairList()
          mobjNeededValues.Add(New NameValuePair("ServerType", menumServerType.ToString))
          mobjNeededValues.Add(New NameValuePair("Server", mstrServer))
          mobjNeededValues.Add(New NameValuePair("ServerPort", mintServerPort.ToString))
          mobjNeededValues.Add(New NameValuePair("EnableSsL", mbooEnableSsL.ToString))
        End If
        Return mobjNeededValues
      End Get
    End Property

    ''' <summary>
    ''' Returns the Security object, creating it if needed, so the call can be chained into
    ''' AddCredentials as in the message that ToString throws.
    ''' </summary>
    Public Function AddServer(serverType As ServerType, pServer As String, pServerPort As Integer, pEnableSsL As Boolean) As Security
      menumServerType = serverType
      mstrServer = pServer
      mintServerPort = pServerPort
      mbooEnableSsL = pEnableSsL
      Return Security
    End Function

    Public ReadOnly Property Security() As Security
      Get
        If mobjSecurity Is Nothing Then mobjSecurity = New Security()
        Return mobjSecurity
      End Get
    End Property

    Public ReadOnly Property Security(ByVal pUserName As String, ByVal pPassword As String) As Security
      Get
        ' Each read replaces the current Security with a new one holding these credentials, and
        ' the old cached credential object goes with it.
        Me.mobjSecurity = New Security(pUserName, pPassword)
        Return Me.mobjSecurity
      End Get
    End Property

    Public ReadOnly Property Key() As String
      Get
        ' The first read builds the key through ToString, which throws AppException while no
        ' Security exists.
        If mstrKey = String.Empty Then ToString()
        Return mstrKey
      End Get
    End Property

    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")>
    Public Overrides Function ToString() As String
      If mobjSecurity Is Nothing Then Throw New AppException("Add a logon ex: EmailMessage->.Logonn.AddServer('smtp.gmail.com', 587, True).AddCredentials('sender@mail.example', 'p@ssword')")
      ' Built once and cached, so later changes to the server, port, SSL flag or credentials leave
      ' the key unchanged.
      If mstrKey = String.Empty Then mstrKey = String.Format("Server:{0};ServerPort:{1};EnableSsL:{2};{3}", mstrServer, mintServerPort.ToString(), mbooEnableSsL.ToString(), mobjSecurity.ToString())
      Return mstrKey
    End Function

    Public Property Server() As String
      Get
        Return mstrServer
      End Get
      Set(value As String)
        Me.mstrServer = value
      End Set
    End Property

    Public Property ServerPort() As Integer
      Get
        Return mintServerPort
      End Get
      Set(value As Integer)
        Me.mintServerPort = value
      End Set
    End Property

    Public Property ServerTyppe() As ServerType
      Get
        Return menumServerType
      End Get
      Set(value As ServerType)
        menumServerType = value
      End Set
    End Property

    Public Property EnableSsL() As Boolean
      Get
        Return mbooEnableSsL
      End Get
      Set(value As Boolean)
        Me.mbooEnableSsL = value
      End Set
    End Property

  End Class

#End Region

End Class
