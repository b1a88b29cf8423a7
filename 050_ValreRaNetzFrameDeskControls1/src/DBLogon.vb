' Binds a database logon form of four text boxes (server, database, user name and password) to a
' DBConnectConfig object in both directions. Assigning DBConnectConfig copies its values into the
' boxes through SetGUI. Each box's TextChanged handler writes the trimmed text back into that same
' object and raises TextChanged with a fixed box name. The test button validates the boxes through
' CheckText, copies all four values, and raises TestButton_Click for the host to run the
' connection test. Errors in every member are caught and passed to RaiseException, not thrown to
' the caller.
#Region " Imports "

Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Desk.Controls0

#End Region

<Serializable()> Partial Public Class DBLogon

    ''' <summary>
    ''' The one config object shared by SetGUI, SetDBConnectionInfo and the four TextChanged
    ''' handlers; when it is Nothing, typing changes only the button caption.
    ''' </summary>
    Private mobjDBConnectConfig As DBConnectConfig
    ''' <summary>
    ''' Sender is one of the fixed names "ServerTextBox", "DatabaseTextBox", "UserNameTextBox" or
    ''' "PasswordTextBox", not the control itself.
    ''' </summary>
    Public Event TextChanged(ByVal Sender As String, ByVal DBConnectConfig As DBConnectConfig)
    ''' <summary>
    ''' Caption that every text change puts back on Button1, replacing "Working...".
    ''' </summary>
    Private mstrTestButtonText As String = "&Test Connection"
    Private mstrSucceeded As String = "Succeeded"
    Private mstrFailed As String = "Failed"
    Private mbooAllowBlankPassword As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Control Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Any failure in InitializeComponent goes to RaiseException instead of escaping the
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        'This call is required by the Control Windows Form Designer.
        Try
            InitializeComponent()
        Catch objException As Exception
            RaiseException(objException)
        End Try

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Property AllowBlankPassword() As Boolean
        Get
            Return mbooAllowBlankPassword
        End Get
        Set(ByVal Value As Boolean)
            mbooAllowBlankPassword = Value
        End Set
    End Property

    Public Property ButtonText_Succeeded() As String
        Get
            Return mstrSucceeded
        End Get
        Set(ByVal Value As String)
            mstrSucceeded = Value
        End Set
    End Property

    Public Property ButtonText_Failed() As String
        Get
            Return mstrFailed
        End Get
        Set(ByVal Value As String)
            mstrFailed = Value
        End Set
    End Property

    Public Property TestButtonText() As String
        Get
            Return mstrTestButtonText
        End Get
        Set(ByVal Value As String)
            mstrTestButtonText = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this fills the boxes, which can fire their TextChanged handlers and raise
    ''' TextChanged events while the value is being assigned.
    ''' </summary>
    Public Property DBConnectConfig() As DBConnectConfig
        Get
            Return mobjDBConnectConfig
        End Get
        Set(ByVal Value As DBConnectConfig)
            Try
                mobjDBConnectConfig = Value
                ' Text such as " srv " goes into the box unchanged, but its handler then writes
                ' the trimmed "srv" back into the new object.
                SetGUI()
            Catch objException As Exception
                RaiseException(objException)
            End Try
        End Set
    End Property

    Public Event TestButton_Click(ByVal DBConnectConfig As DBConnectConfig)

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If CheckText() Then

                ' The caption stays "Working..." until a text change resets it within this
                ' control.
                Button1.Text = "Working..."

                SetDBConnectionInfo()

                ' The argument can be Nothing if no config was assigned, because
                ' SetDBConnectionInfo skips the copy in that case.
                RaiseEvent TestButton_Click(DBConnectConfig)
            End If
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing a box that held text fires its TextChanged handler, so an attached config also ends
    ''' up with empty values.
    ''' </summary>
    Public Sub Reset()
        Try
            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox3.Text = ""
            TextBox4.Text = ""


            TextBox1.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
            TextBox4.Enabled = True


            TextBox1.Visible = True
            TextBox2.Visible = True
            TextBox3.Visible = True
            TextBox4.Visible = True


        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False at the first blank among server, database and user name. For example, a blank
    ''' server and a blank database show only "Server is blank.". If an exception is caught, the
    ''' function also returns False, because that is a Boolean's default value.
    ''' </summary>
    Private Function CheckText() As Boolean
        Try
            If Trim(TextBox1.Text) = "" Then
                RaiseMessage("Server is blank.")
                Return False
            End If
            If Trim(TextBox2.Text) = "" Then
                RaiseMessage("Database is blank.")
                Return False
            End If
            If Trim(TextBox3.Text) = "" Then
                RaiseMessage("User Name is blank.")
                Return False
            End If
            ' A blank password blocks the test only when AllowBlankPassword is False. Otherwise it
            ' shows a notice and still returns True.
            If mbooAllowBlankPassword = False And Trim(TextBox4.Text) = "" Then
                RaiseMessage("Password cannot be blank.")
                Return False
            ElseIf mbooAllowBlankPassword = True And Trim(TextBox4.Text) = "" Then
                RaiseMessage("Password is blank.")
            End If
            Return True
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Function


    ''' <summary>
    ''' Copies all four boxes at once before the test event, so the object matches the screen even
    ''' if no handler ran.
    ''' </summary>
    Private Sub SetDBConnectionInfo()
        Try
            If Not DBConnectConfig Is Nothing Then
                mobjDBConnectConfig.Server = Trim(Me.TextBox1.Text)
                mobjDBConnectConfig.Database = Trim(Me.TextBox2.Text)
                mobjDBConnectConfig.UserName = Trim(Me.TextBox3.Text)
                mobjDBConnectConfig.Password = Trim(Me.TextBox4.Text)
            End If
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    Private Sub SetGUI()
        Try

            If Not DBConnectConfig Is Nothing Then
                Me.TextBox1.Text = mobjDBConnectConfig.Server
                Me.TextBox2.Text = mobjDBConnectConfig.Database
                Me.TextBox3.Text = mobjDBConnectConfig.UserName
                Me.TextBox4.Text = mobjDBConnectConfig.Password
            End If

        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Each keystroke updates the shared object right away, so listeners see partial values such as
    ''' "sr" while the user types.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            If Not DBConnectConfig Is Nothing Then

                mobjDBConnectConfig.Server = Trim(Me.TextBox1.Text)

                RaiseEvent TextChanged("ServerTextBox", mobjDBConnectConfig)

            End If

            Button1.Text = mstrTestButtonText

        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Try
            If Not DBConnectConfig Is Nothing Then

                mobjDBConnectConfig.Database = Trim(Me.TextBox2.Text)

                RaiseEvent TextChanged("DatabaseTextBox", mobjDBConnectConfig)
            End If

            Button1.Text = mstrTestButtonText
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        Try
            If Not DBConnectConfig Is Nothing Then

                mobjDBConnectConfig.UserName = Trim(Me.TextBox3.Text)

                RaiseEvent TextChanged("UserNameTextBox", mobjDBConnectConfig)
            End If

            Button1.Text = mstrTestButtonText
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        Try
            If Not DBConnectConfig Is Nothing Then

                mobjDBConnectConfig.Password = Trim(Me.TextBox4.Text)

                RaiseEvent TextChanged("PasswordTextBox", mobjDBConnectConfig)
            End If

            Button1.Text = mstrTestButtonText
        Catch objException As Exception
            RaiseException(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions reported through the base class's Exception event are passed to Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub

End Class
