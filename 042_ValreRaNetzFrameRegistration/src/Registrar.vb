Imports ValreRa.NetzFrame.Syztem
Imports System.Web


''' <summary>
''' This class is used to manage and control a 
''' Software Product's distribution and ideally 
''' used in a plugin architecture regardless of 
''' the plug type.
''' </summary>
<Serializable()> Public Class Registrar
    Inherits ObjectZ

    Public Event GoRegister(ByVal RegisteredEmailAddress As String, ByVal RegisteredMachineName As String, ByVal RegisterMessage As Data.Com.BooleanMessageWrapper)
    Public Event TrialDays_Left(ByVal Days As Integer)
    Public Event CurrentStatus(ByVal Status As Status)
    Private WithEvents mobjTrialTimer As System.Timers.Timer
    Private WithEvents mobjNotificationEmail As Notification.Email
    Private WithEvents mobjRegisterMessage As Data.Com.BooleanMessageWrapper
    Private WithEvents mobjAlgoText As Security.Encryption.Symmetric.AlgorithmForText2
    Private Enum NotifyEmail
        Month
        Week
        Day
        Ended
    End Enum
    ' Object Declarations: Establish variable types 
    Private mobjIni As Data.HardDrive.InitZFile
    Private mstrScrambleKey1 As String
    Private mstrScrambleKey2 As String
    ''' <summary>
    ''' Number of days a Trial is available.
    ''' </summary>
    Private mintTrialDays As Integer
    Private Const mcIHour As Integer = 3600000
    Private mintTrialHours As Integer
    Public NotifySMTPServer As String
    Public NotifyEmailAddress As String
    Public ProductName As String
    Public DeviceName As String
    Private mstrHardCodeMachineDomainName As String

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.new(CallerAssemblyLocation)
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String, ByVal MachineDomainName As String)
        MyBase.new(CallerAssemblyLocation)
        mstrHardCodeMachineDomainName = MachineDomainName
    End Sub

    Private ReadOnly Property MachineDomainName() As String
        Get
            If mstrHardCodeMachineDomainName Is Nothing Then
                Return MyBase.MachineDomainName
            Else
                Return mstrHardCodeMachineDomainName
            End If
        End Get
    End Property

    ''' <summary>
    ''' This is like the Trial Number that usually comes  
    ''' with a product ( I've done this throughout the  
    ''' years ) but is more configurable due to the  
    ''' this class.  This method contains a 'Test 
    ''' Initialization Period' that determines the  
    ''' shortest/longest  amount of time for intially  
    ''' testing your Publication.  ( ie. Based upon  
    ''' how you are validating it on the machine  
    ''' compared to other apps. )
    ''' </summary>
    Public Sub Start(ByVal TrialDays As Integer, ByVal Test_Interval As TestInterval)
        Try
            Boot() 'Run Start to Finish if necessary

            'Check if init file is there
            If CheckFile() Then
                'Get Trial Time Intervals
                Time(TrialDays)

                'Time the interval to take in consideration how it needs 
                'to be adjusted to remove user's speeding the clock up
                'The best way I figured was to recompute every 1 hour
                'based on current date time versus date time when this 
                'routine started.  Variables are compared so something must be in place
                Dim bol As Boolean = True
                Select Case Test_Interval
                    Case TestInterval.Second
                        mobjTrialTimer = New System.Timers.Timer(1000)
                    Case TestInterval.TenSeconds
                        mobjTrialTimer = New System.Timers.Timer(10000)
                    Case TestInterval.OneMinute
                        mobjTrialTimer = New System.Timers.Timer(60000)
                    Case Else
                        Throw New Exception("TestInterval Invalid.")
                End Select
                If bol = True Then mobjTrialTimer.Enabled = True Else mobjTrialTimer.Enabled = False
            Else
                Throw New Exception("ValreRa.NetzFrame.Registration.ini file has been corrupted.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as the other Start() but with a 1 hour timer interval between checks.
    ''' </summary>
    Public Sub Start(ByVal TrialDays As Short)
        Try
            Boot() 'Run Start to Finish if necessary

            'Check if init file is there
            If CheckFile() Then
                'Get Trial Time Intervals
                Time(TrialDays)

                'Time the interval to take in consideration how it needs 
                'to be adjusted to remove user's speeding the clock up
                'The best way I figured was to recompute every 1 hour
                'based on current date time versus date time when this 
                'routine started.  Variables are compared so something must be in place
                mobjTrialTimer = New System.Timers.Timer(mcIHour)

                mobjTrialTimer.Enabled = True
            Else
                Throw New Exception("ValreRa.NetzFrame.Registration.ini file has been corrupted.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Sub Start(ByVal TrialDays As Short, ByVal GetInfo As Boolean)
        Try
            If GetInfo Then
                Boot()
                Time(TrialDays)
            Else
                Throw New Exception("Constructor exception : GetInfo only works for True.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub


    Private Sub Time(ByVal TrialDays As Short)
        Try
            mintTrialDays = TrialDays

            'Simply convert TrialDays to Hours here
            mintTrialHours = TrialDays * 24
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Boot()
        Try
            If ProductName = "" Then Throw New Exception("ProductName is nothing.")
            If DeviceName = "" Then Throw New Exception("DeviceName is nothing.")
            'Scramble Keys for Windows User limitation
            mobjRegisterMessage = New Data.Com.BooleanMessageWrapper
            mobjAlgoText = New Security.Encryption.Symmetric.AlgorithmForText2
            mobjNotificationEmail = New Notification.Email(CallerLocation)
            Dim strSrc As String = Syztem.Environment.FindGACRoot() & "ValreRa.NetzFrame.Registration.ini"
            If IO.File.Exists(strSrc) = False Then Throw New Exception(strSrc & " required in GAC Root.")
            mobjIni = New Data.HardDrive.InitZFile(strSrc, False)
            mobjIni.Open(Data.HardDrive.FileOpenMode.ReadWrite)
            mstrScrambleKey1 = mobjAlgoText.Encrypt(ProductName & ":" & DeviceName & "-" & "C4EfABE8B-E5*D4-4374-BD$53-5056AEk#5159EC", Nothing)
            mstrScrambleKey2 = mobjAlgoText.Encrypt("1&742hBBD1-CBA9-42a15-8C46-EFDvBE9AF84D%8", Nothing)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Function CheckFile() As Boolean
        Try
            If mobjIni Is Nothing Then
                Return False
            Else
                If mobjIni.ElementExists(mstrScrambleKey2, "Registration") Then
                    Return True
                Else
                    mobjIni = Nothing
                    Return False
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' This raises an event to pick up the 
    ''' EncryptedRegistrationKey,  "ProductNumber:MachineName" and 
    ''' "RegisteredEmailAddress" for use with the Register 
    ''' method Register(strEncryptedRegistrationKey) .
    ''' </summary>
    Public Sub Register()
        Try
            'Raise an event for grabbing 'EncryptedRegistrationKey'
            'to partner with "ProductName:MachineName"
            'and the 'RegisteredEmailAddress' for Registration
            RaiseEvent GoRegister(RegisteredEmailAddress, MachineDomainName, mobjRegisterMessage)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Allows card for manual registration using Registrar manually without a Server emulated by 
    ''' grabbing my'EncryptedRegistrationKey property' and sending it manually to you for you to 
    ''' then put into the 'Register(ByVal EncryptedRegistrationKey As String)' method for me.
    ''' </summary>
    Public Sub Register(ByVal EncryptedRegistrationKey As String)
        Try
            RegisteredString() = EncryptedRegistrationKey
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is the encrypted version of the 
    ''' 'EncryptedRegistrationKey (RegisteredString)' obtained from a website 
    ''' or set on the server by the System's Publisher and then 
    ''' manually emalated while awaiting for a registration server 
    ''' version.
    ''' </summary>
    Public ReadOnly Property EncryptedRegistrationKey() As String
        Get
            Try
                Return mobjIni.Str(ProductDevice, MachineDomainName, "")
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Public Property RegisteredEmailAddress() As String
        Get
            Return mobjIni.Str(ProductDevice, "RegisteredEmailAddress")
        End Get
        Set(ByVal Value As String)
            mobjIni.Str(ProductDevice, "RegisteredEmailAddress") = Value
            mobjIni.WriteToDisk()
        End Set
    End Property


    Public ReadOnly Property Info(ByVal PKey As String) As Info
        Get
            Try
                Info.Status = Me.Check(PKey)
                Info.TrialDaysLeft = TrialDaysLeft
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property


    'Return Types:
    'CurrentTrial, End
    'Registered With:   {Number:"ABC"}
    'RegExpired
    Public Function Check(Optional ByVal PKey As String = Nothing) As Status
        Try
            If CheckFile() Then
                If IsRegistered(PKey) Then Return Status.Registered
                'The following line varifies the registry exist to let 
                'the user know once again if they already expired
                If ExpiredOnMachine Then
                    Return Status.Expired
                ElseIf TrialDaysLeft > 0 Then
                    Return Status.Trial
                Else
                    ExpiredOnMachine = True 'Expire the product on the machine 
                    Return Status.Expired
                End If
            Else
                Return Status.RegFileCorrupt
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function IsRegistered(ByVal PKey As String) As Boolean
        Try
            'Check if registered: QUICK and NOT secure
            If PKey Is Nothing Then
                Return False
            Else
                Dim strRegisteredString As String = RegisteredString(PKey)
                If InStr(strRegisteredString, MachineDomainName) > 0 Then
                    If InStr(strRegisteredString, RegisteredEmailAddress) > 0 Then
                        Return True
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    'Product Name and Device (Generally Box Name) Key
    'Formatted based on the programmer's choice 
    'and used for registration purposes
    '
    'DeviceName[PKey 'UsedAsKey' DoesNotContainProductName] = 'AutoNumber String'
    '   -- this is encrypted preventing
    'ProductName.[PKey] = {Device:"01-XXXX.YYY.Z"} | #Trial / {Number:"ABC"}
    'Machine.Config -> User -> GetSetting("StringMadeUpHereExcept{GAC}[tamper]"), PKeyMadeUpHere, "Start", TheDate-Time

    Private ReadOnly Property ProductDevice() As String
        Get
            Try
                Return ProductName & ":" & DeviceName
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Decrypts the stored key on Get and stores the key on Set
    ''' </summary>
    ''' <param name="PKey"></param>
    ''' <value>PKey for mobjIni.Str(MachineDomainName,ProductDevice)</value>
    Private Property RegisteredString(Optional ByVal PKey As String = Nothing) As String
        Get
            Try
                'Get the Encrypted Key
                Dim strEncryptedKey As String = EncryptedRegistrationKey()

                'UnEncrypt Registration Key into the the Register Key with:
                '([MachineName]:[ProductName]:[RegisteredUserID])
                'The PKey is from the Publisher and is the Key
                'to unlocking the registration key
                If strEncryptedKey <> "" Then
                    Dim objTextAlgo As New Security.Encryption.Symmetric.AlgorithmForText2
                    Return objTextAlgo.Decrypt(strEncryptedKey, PKey)
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                'If the Regkey is passed as a String Value
                'to register then store the key
                mobjIni.Str(ProductDevice, MachineDomainName, "") = Value
                mobjIni.WriteToDisk()
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

    Public Property ExpiredOnMachine() As Boolean
        Get
            Try
                If ProductName = "" Then Throw New Exception("ProductName is nothing.")
                If DeviceName = "" Then Throw New Exception("DeviceName is nothing.")
                Dim str As String = GetSetting(ProductName, DeviceName, mstrScrambleKey1, "")

                'Check if Expired Mark is in place -- there is no need to write extra resources
                'to set it meaning testing different tampers is pointless since this one will
                'throw an error
                If str = mstrScrambleKey2 Then
                    Return True 'Expired
                Else
                    Return False 'Not Expired
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                If ProductName = "" Then Throw New Exception("ProductName is nothing.")
                If DeviceName = "" Then Throw New Exception("DeviceName is nothing.")
                If Value = True Then
                    SaveSetting(ProductName, DeviceName, mstrScrambleKey1, mstrScrambleKey2)
                Else
                    SaveSetting(ProductName, DeviceName, mstrScrambleKey1, "9E47D597")
                End If
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    '''  Check Number of Days till Trial Expires
    ''' </summary>
    Public ReadOnly Property TrialDaysLeft() As Short
        Get
            Try
                Return Math.Round((mintTrialHours - TotalHoursElapsed) / 24)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Public Property TotalHoursElapsed(Optional ByVal Increment As Boolean = False) As Integer
        Get
            Return mobjIni.Int("Registration", mstrScrambleKey2, 0, True)
        End Get
        Set(ByVal Value As Integer)
            mobjIni.Int("Registration", mstrScrambleKey2, 0, True) = CShort(IIf(Increment = True, Value + 1, Value))
            mobjIni.WriteToDisk()
        End Set
    End Property

    Private Sub mobjTrialTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mobjTrialTimer.Elapsed
        Try
            'Add one hour to the hours elapsed
            TotalHoursElapsed(True) = TotalHoursElapsed

            'ReRegistrar based Trial Days from the First Start of the App
            'and the DateTimeParam
            If TotalHoursElapsed <= mintTrialHours Then
                Dim shrDaysLeft As Integer = TrialDaysLeft
                Me.Notify(shrDaysLeft)
                'Messages
                RaiseEvent TrialDays_Left(shrDaysLeft)
                RaiseEvent CurrentStatus(Check())
            Else
                RaiseEvent CurrentStatus(Status.Expired)
                Me.Notify(0)
                mobjTrialTimer.Enabled = False
            End If

            'Set Keys in the Ini file
            mobjIni.WriteToDisk()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Notify(ByVal DaysLeftOnTrial As Integer)
        'If some versions of your software somehow did not 
        'activate this Notify() then this will be useful to
        'have in there as a method
        Try
            If DaysLeftOnTrial > 31 Then
                Exit Sub
            End If

            If NotifySMTPServer <> "" Then
                Dim strTo As String = NotifyEmailAddress
                If strTo <> "" Then
                    'Variable Declarations
                    Dim strInit As String = Syztem.Environment.FindGACRoot() & "ValreRa.NetzFrame.Registration.ini"
                    mobjIni = New Data.HardDrive.InitZFile(strInit, False)
                    mobjIni.Open(Data.HardDrive.FileOpenMode.ReadWrite)
                    Dim strFrom As String = System.Environment.MachineName & "@" & UserDomain & ".local"

                    'Go through the Notification
                    If DaysLeftOnTrial <= 31 And DaysLeftOnTrial > 7 Then
                        If mobjIni.Bool("Notification", "MonthNoticeSent", False) = False Then
                            mobjNotificationEmail.SendAsHTML(ProductName & "." & DeviceName & ".Reg1MonthNotice.html", NotifySMTPServer, strTo, strFrom, ProductName & " 1 Month Notification.", Web.Mail.MailPriority.High, Nothing)
                            mobjIni.Bool("Notification", "MonthNoticeSent") = True
                            mobjIni.WriteToDisk()
                        End If
                    ElseIf DaysLeftOnTrial <= 7 And DaysLeftOnTrial > 1 Then
                        If mobjIni.Bool("Notification", "WeekNoticeSent", False) = False Then
                            mobjNotificationEmail.SendAsHTML(ProductName & "." & DeviceName & ".Reg1WeekNotice.html", NotifySMTPServer, strTo, strFrom, ProductName & " 1 Week Notification.", Web.Mail.MailPriority.High, Nothing)
                            mobjIni.Bool("Notification", "WeekNoticeSent") = True
                            mobjIni.WriteToDisk()
                        End If
                    ElseIf DaysLeftOnTrial = 1 Then
                        If mobjIni.Bool("Notification", "OneDayNoticeSent", False) = False Then
                            mobjNotificationEmail.SendAsHTML(ProductName & "." & DeviceName & ".Reg1DayNotice.html", NotifySMTPServer, strTo, strFrom, ProductName & " 1 Day Notification.", Web.Mail.MailPriority.High, Nothing)
                            mobjIni.Bool("Notification", "OneDayNoticeSent") = True
                            mobjIni.WriteToDisk()
                        End If
                    ElseIf DaysLeftOnTrial = 0 Then
                        If mobjIni.Bool("Notification", "EndNoticeSent", False) = False Then
                            mobjNotificationEmail.SendAsHTML(ProductName & "." & DeviceName & ".RegEndNotice.html", NotifySMTPServer, strTo, strFrom, ProductName & " Trial Has Ended.", Web.Mail.MailPriority.High, Nothing)
                            mobjIni.Bool("Notification", "EndNoticeSent") = True
                            mobjIni.WriteToDisk()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjNotificationEmail_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjNotificationEmail.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub mobjNotificationEmail_Message(ByVal What As String) Handles mobjNotificationEmail.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjRegisterMessage_Received(ByVal OK As Boolean) Handles mobjRegisterMessage.Received
        Try
            If OK = True Then
                'Save the Registration Key
                RegisteredString() = RegisteredString()
            Else
                Throw New Exception("Registration Failure.")
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjAlgoText_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ExceptionType) Handles mobjAlgoText.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub mobjAlgoText_Message(ByVal What As String) Handles mobjAlgoText.Message
        RaiseMessage(What)
    End Sub
End Class
