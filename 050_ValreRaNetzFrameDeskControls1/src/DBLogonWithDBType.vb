' Wraps the DbLogon1 logon control with a server-type combo box and a file-browse button, and
' keeps a DBConnectConfig in step with both. On load, the combo box is filled with the key names
' from the Connection_Strings section of an INI file under the GAC root. Choosing an entry, or
' assigning DBConnectConfig, pushes the config into DbLogon1 and calls SetGUI, which picks a field
' layout from the config's product type. The child's test click is re-raised together with a
' shared BooleanMessageWrapper, whose Received result sets the button caption to the success or
' failure text.
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Data.Com

<Serializable()> _
Public Class DBLogonWithDBType
    Inherits ValreRa.NetzFrame.Desk.Controls0.UserControlZ
    ''' <summary>
    ''' Reader for the INI file. It is created and opened for reading in the Load handler and kept
    ''' in this field afterwards.
    ''' </summary>
    Private mobjAvailableConnections As InitZFile
    ''' <summary>
    ''' Latest config seen by this control. It is replaced by the DBConnectConfig setter and by
    ''' every DbLogon1 text change, and edited in place when the combo selection changes.
    ''' </summary>
    Private mobjDBConnectConfig As DBConnectConfig
    ''' <summary>
    ''' A single instance is created with the control and passed to every TestButton_Click. Its
    ''' Received event is handled by Message_Received.
    ''' </summary>
    Private WithEvents mobjBoolMessageWrapper As New ValreRa.NetzFrame.Data.Com.BooleanMessageWrapper

    ''' <summary>
    ''' Raised with the wrapper so that a listener has an object through which a Boolean result can
    ''' come back to this control.
    ''' </summary>
    Public Event TestButton_Click(ByVal DBConnectConfig As DBConnectConfig, ByVal MessageWrapper As BooleanMessageWrapper)
    ''' <summary>
    ''' Raised on a combo selection change and on a DbLogon1 text change. It is not raised by the
    ''' DBConnectConfig setter.
    ''' </summary>
    Public Event Changed(ByVal DBConnectConfig As DBConnectConfig)

#Region "cTor"
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Passes the caller's assembly location to the base control. A failure in InitializeComponent
    ''' is reported through RaiseException instead of escaping the constructor.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        ' This call is required by the Windows Form Designer.
        Try : InitializeComponent() : Catch ex As Exception : RaiseException(ex) : End Try
    End Sub
#End Region

#Region "Properties"
    Public Property AllowBlankPassword() As Boolean
        Get
            Return DbLogon1.AllowBlankPassword
        End Get
        Set(ByVal Value As Boolean)
            DbLogon1.AllowBlankPassword = Value
        End Set
    End Property

    Public Property ButtonText_Succeeded() As String
        Get
            Return DbLogon1.ButtonText_Succeeded
        End Get
        Set(ByVal Value As String)
            DbLogon1.ButtonText_Succeeded = Value
        End Set
    End Property

    Public Property ButtonText_Failed() As String
        Get
            Return DbLogon1.ButtonText_Failed
        End Get
        Set(ByVal Value As String)
            DbLogon1.ButtonText_Failed = Value
        End Set
    End Property

    Public Property TestButtonText() As String
        Get
            Return DbLogon1.TestButtonText
        End Get
        Set(ByVal Value As String)
            DbLogon1.TestButtonText = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the config, hands it to DbLogon1, and then lays out the fields from the value
    ''' DbLogon1 reports back, not from Value directly.
    ''' </summary>
    Public WriteOnly Property DBConnectConfig() As DBConnectConfig
        Set(ByVal Value As DBConnectConfig)
            Try
                mobjDBConnectConfig = Value
                DbLogon1.DBConnectConfig = Value
                SetGUI(DbLogon1.DBConnectConfig)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Set
    End Property
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Restores the combo prompt, which is the same text SetGUI shows for an empty description, and
    ''' then resets the child logon control.
    ''' </summary>
    Public Sub Reset()
        Try
            ComboBox1.Text = "Select a server type."
            DbLogon1.Reset()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps mobjDBConnectConfig synced with the child's edits, so later combo changes and file
    ''' browsing work on the current values.
    ''' </summary>
    Public Sub DBLogon_TextChanged(ByVal Sender As String, ByVal DBConnectConfig As ValreRa.NetzFrame.Data.HardDrive.DBConnectConfig) Handles DbLogon1.TextChanged
        Try
            mobjDBConnectConfig = DBConnectConfig
            RaiseEvent Changed(mobjDBConnectConfig)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Components Events"
    Private Sub DBLogonWithDBType_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The second constructor argument and the read mode are fixed here. The file path
            ' comes from the INIFile property.
            mobjAvailableConnections = New InitZFile(INIFile, False)
            mobjAvailableConnections.Open(FileOpenMode.Read)

            Dim mstrArray As String()

            ' A Nothing result leaves the combo box empty without error, because of the check
            ' below.
            mstrArray = mobjAvailableConnections.SectionArray("Connection_Strings", True)

            If Not mstrArray Is Nothing Then
                For Each X As String In mstrArray
                    Dim S() As String
                    ' Chr(61) is the equals sign, so S(0) is the text before the first one. For
                    ' example, an entry "Oracle=Provider=x" adds "Oracle". Entries with nothing
                    ' before the equals sign are skipped.
                    S = X.Split(Chr(61))
                    If S(0) <> "" Then
                        ComboBox1.Items.Add(S(0))
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Private methods"
    Private ReadOnly Property INIFile() As String
        Get
            Try
                ' The file name is appended directly to whatever FindGACRoot returns.
                Return Environment.FindGACRoot() & "ValreRa.NetzFrame.Data.base.ini"
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns an OpenFileDialog filter in "description|pattern" form for Access and Foxpro. Every
    ''' other type gets an empty filter.
    ''' </summary>
    Private Function FileFilter(ByVal DatabaseProduct_Type As DatabaseProductType) As String
        Try
            Select Case DatabaseProduct_Type
                Case DatabaseProductType.Microsoft_Access
                    Return "Access|*.mdb"

                Case DatabaseProductType.Foxpro
                    Return "Foxpro|*.dbc"

                Case Else
                    Return ""

            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            ' With no config assigned yet, only the test caption is reset and Changed is not
            ' raised.
            If Not mobjDBConnectConfig Is Nothing Then
                ' Writes the selected combo text into the config as its product description. The
                ' layout then follows whatever DatabaseProduct_Type the config reports.
                mobjDBConnectConfig.DatabaseProduct_Description = CStr(ComboBox1.SelectedItem)

                DbLogon1.DBConnectConfig = mobjDBConnectConfig
                SetGUI(mobjDBConnectConfig)

                RaiseEvent Changed(mobjDBConnectConfig)

            End If
            ' Sets the child's stored test text back to a fixed caption after every selection,
            ' including when no config is present.
            TestButtonText = "Test Connection"
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub SetGUI(ByVal DBConnectConfig As DBConnectConfig)
        Try
            ' An empty description shows the same prompt that Reset uses.
            ComboBox1.Text = IIf(DBConnectConfig.DatabaseProduct_Description = "", "Select a server type.", DBConnectConfig.DatabaseProduct_Description)

            ' Types matching no case keep the previous layout, while the combo text above is still
            ' updated.
            Select Case DBConnectConfig.DatabaseProduct_Type
                Case DatabaseProductType.Default_01, DatabaseProductType.Default_02, DatabaseProductType.Default_03, DatabaseProductType.Microsoft_SQLServer
                    SetGUIDefault(DBConnectConfig)

                Case DatabaseProductType.Oracle, DatabaseProductType.Oracle_ODBC_Driver, DatabaseProductType.Oracle_OLE_DB_Provider
                    SetGUIForOracle(DBConnectConfig)

                Case DatabaseProductType.IBM_DB2
                    SetGUIDefault(DBConnectConfig)

                Case DatabaseProductType.MySQL
                    SetGUIDefault(DBConnectConfig)

                Case DatabaseProductType.Microsoft_Access, DatabaseProductType.Foxpro
                    SetGUIForFileBased(DBConnectConfig)
            End Select

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Server-style layout: all four fields are enabled and filled from the config, the second
    ''' field is labelled as the database name, and the browse button is hidden.
    ''' </summary>
    Private Sub SetGUIDefault(ByVal DBConnectConfig As DBConnectConfig)
        Try
            Button1.Visible = False
            Button1.Enabled = False
            DbLogon1.Button1.Text = DbLogon1.TestButtonText

            DbLogon1.TextBox1.Text = DBConnectConfig.Server
            DbLogon1.TextBox1.Enabled = True
            DbLogon1.Label2.Enabled = True

            DbLogon1.TextBox2.Text = DBConnectConfig.Database
            DbLogon1.TextBox2.Enabled = True
            DbLogon1.Label3.Text = "Database Name :"
            DbLogon1.Label3.Enabled = True


            DbLogon1.TextBox3.Text = DBConnectConfig.UserName
            DbLogon1.TextBox3.Enabled = True
            DbLogon1.Label4.Enabled = True

            DbLogon1.TextBox4.Text = DBConnectConfig.Password
            DbLogon1.TextBox4.Enabled = True
            DbLogon1.Label5.Enabled = True

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' File-based layout for Access and Foxpro: only the second field stays editable, labelled as
    ''' the database file, and the browse button is shown to fill it. The other fields show N/A and
    ''' are disabled.
    ''' </summary>
    Private Sub SetGUIForFileBased(ByVal DBConnectConfig As DBConnectConfig)
        Try
            Button1.Visible = True
            Button1.Enabled = True
            DbLogon1.Button1.Text = DbLogon1.TestButtonText

            DbLogon1.TextBox1.Text = "N/A"
            DbLogon1.TextBox1.Enabled = False
            DbLogon1.Label2.Enabled = False

            DbLogon1.TextBox2.Text = DBConnectConfig.Database
            DbLogon1.TextBox2.Enabled = True
            DbLogon1.Label3.Text = "Database File :"
            DbLogon1.Label3.Enabled = True

            DbLogon1.TextBox3.Text = "N/A"
            DbLogon1.TextBox3.Enabled = False
            DbLogon1.Label4.Enabled = False

            DbLogon1.TextBox4.Text = "N/A"
            DbLogon1.TextBox4.Enabled = False
            DbLogon1.Label5.Enabled = False
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Oracle layout: the server box shows N/A and is disabled while its label stays enabled, and
    ''' the second field is labelled as the data source.
    ''' </summary>
    Private Sub SetGUIForOracle(ByVal DBConnectConfig As DBConnectConfig)
        Try
            Button1.Visible = False
            Button1.Enabled = False
            DbLogon1.Button1.Text = DbLogon1.TestButtonText

            DbLogon1.TextBox1.Text = "N/A"
            DbLogon1.TextBox1.Enabled = False
            DbLogon1.Label2.Enabled = True

            DbLogon1.TextBox2.Text = DBConnectConfig.Database
            DbLogon1.TextBox2.Enabled = True
            DbLogon1.Label3.Text = "Data Source :"
            DbLogon1.Label3.Enabled = True

            DbLogon1.TextBox3.Text = DBConnectConfig.UserName
            DbLogon1.TextBox3.Enabled = True
            DbLogon1.Label4.Enabled = True

            DbLogon1.TextBox4.Text = DBConnectConfig.Password
            DbLogon1.TextBox4.Enabled = True
            DbLogon1.Label5.Enabled = True
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The filter follows the stored config's product type. With Access, for example, the
            ' dialog lists *.mdb files.
            OpenFileDialog1.Filter = FileFilter(mobjDBConnectConfig.DatabaseProduct_Type)
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

                ' Only the text box changes here. The config itself is updated through the child's
                ' TextChanged event, if DbLogon1 raises it.
                DbLogon1.TextBox2.Text = OpenFileDialog1.FileName
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Private forwarded event"
    Private Sub TestButton_Click_(ByVal DBConnectConfig As DBConnectConfig) Handles DbLogon1.TestButton_Click
        ' Re-raises the child's test click with this control's wrapper, so that the Received event
        ' of that wrapper can report the result back here.
        RaiseEvent TestButton_Click(DBConnectConfig, mobjBoolMessageWrapper)
    End Sub

    ''' <summary>
    ''' Sets the child's button caption from the Boolean result, using the ButtonText_Succeeded or
    ''' ButtonText_Failed property.
    ''' </summary>
    Private Sub Message_Received(ByVal OK As Boolean) Handles mobjBoolMessageWrapper.Received
        Try
            If OK = True Then
                DbLogon1.Button1.Text = ButtonText_Succeeded
            Else
                DbLogon1.Button1.Text = ButtonText_Failed
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the child's messages and exception reports unchanged, so that listeners only need
    ''' to subscribe to this control.
    ''' </summary>
    Private Sub DbLogon1_Message(ByVal What As String) Handles DbLogon1.Message
        RaiseMessage(What)
    End Sub

    Private Sub DbLogon1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles DbLogon1.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    ''' <summary>
    ''' Exceptions the base control reports through its Exception event are passed to
    ''' Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub
#End Region

End Class
