Imports ValreRa.NetzFrame.Data.base.Objects
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.AlbeMex.User.Client
Imports ValreRa.AlbeMex.User.Desk.Controls

''' <summary>
''' The user's window on the AlbeMex server: the channel to it is chosen and tested, then a query
''' or a stored procedure runs on the database of an AlbeMex key and what it returns is shown.
''' Host, key, ports and channel are kept in the State section "Frame".
''' </summary>
Public Class Frame

    Private WithEvents mobjProxy As ValreRa.AlbeMex.User.Client.Proxy
    ''' <summary>
    ''' The same proxy as the desk-file runner, which reports what a query or procedure returned.
    ''' </summary>
    Private WithEvents mobjDeskFileProxy As DataDeskFileProxy
    ''' <summary>
    ''' The product of the key's database, known once a test has reached it.
    ''' </summary>
    Private menuDatabaseProductType As DatabaseProductType

    Public Sub New()
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)
        Try
            InitializeComponent()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#Region " Channel "

    Private Sub Frame_SetState() Handles MyBase.SetState
        Try
            TextBox1.Text = State.Str("Frame", "DomainHost", "")
            TextBox2.Text = State.Str("Frame", "WWDKey", "")
            WWDChannelsControl1.Set_State(State.Int("Frame", "HTTPPort", 80), State.Int("Frame", "HTTPSPort", 443), State.Str("Frame", "Protocol", "HTTP"))
            SetReturnTypes()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub WWDChannelsControl1_UseChannel(ByVal ProtocolType As ProtocolType) Handles WWDChannelsControl1.UseChannel
        Try
            State.Str("Frame", "Protocol") = IIf(ProtocolType = ProtocolType.HTTPS, "HTTPS", "HTTP")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub WWDChannelsControl1_HTTPChannelPortChanged(ByVal Port As Short) Handles WWDChannelsControl1.HTTPChannelPortChanged
        Try
            State.Int("Frame", "HTTPPort") = Port
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub WWDChannelsControl1_HTTPSChannelPortChanged(ByVal Port As Short) Handles WWDChannelsControl1.HTTPSChannelPortChanged
        Try
            State.Int("Frame", "HTTPSPort") = Port
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the chosen channel to the host and pings the key's database through it.
    ''' </summary>
    Private Sub WWDChannelsControl1_TestWWD() Handles WWDChannelsControl1.TestWWD
        Try
            State.Str("Frame", "DomainHost") = TextBox1.Text.Trim
            State.Str("Frame", "WWDKey") = TextBox2.Text.Trim
            Dim lblnHTTPS As Boolean = State.Str("Frame", "Protocol", "HTTP") = "HTTPS"
            ' A proxy whose Configure failed stays blocked, so each test takes a new one.
            mobjProxy = New ValreRa.AlbeMex.User.Client.Proxy
            mobjDeskFileProxy = mobjProxy
            mobjProxy.Configure(TextBox1.Text.Trim, State.Int("Frame", IIf(lblnHTTPS, "HTTPSPort", "HTTPPort"), IIf(lblnHTTPS, 443, 80)), IIf(lblnHTTPS, ProtocolType.HTTPS, ProtocolType.HTTP))
            mobjProxy.Open()
            Dim lobjPing As Ping = mobjProxy.CanConnect(TextBox2.Text.Trim, True)
            menuDatabaseProductType = lobjPing.DatabaseProductType
            If lobjPing.Connection_Succeeded Then
                WWDChannelsControl1.SetGUI(IIf(lblnHTTPS, GUISet.HTTPS_OK, GUISet.HTTP_OK))
            Else
                WWDChannelsControl1.SetGUI(IIf(lblnHTTPS, GUISet.HTTPS_Failed, GUISet.HTTP_Failed))
            End If
            SetReturnTypes()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Query or stored procedure "

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        SetReturnTypes()
    End Sub

    ''' <summary>
    ''' The return types on offer depend on the use and on the database's product.
    ''' </summary>
    Private Sub SetReturnTypes()
        Try
            DataReturnTypeComboBox1.SetItems(IIf(RadioButton1.Checked, DataReturnTypeComboBox.UseFor.Query, DataReturnTypeComboBox.UseFor.StoredProcedure), menuDatabaseProductType, 0)
            SprocParamsDataGrid1.Visible = RadioButton2.Checked
            If RadioButton2.Checked AndAlso menuDatabaseProductType <> DatabaseProductType.None Then SprocParamsDataGrid1.SetGUI(menuDatabaseProductType)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The query or procedure goes to the proxy as the desk file (.wwdq or .wwdsp) that it runs,
    ''' under the keys that it reads.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If mobjDeskFileProxy Is Nothing Then
                RaiseMessage("Test the channel first.")
                Exit Sub
            End If
            Dim lstrForm As String = IIf(RadioButton1.Checked, "QueryForm", "StoredProcedureForm")
            Dim lobjDeskFile As New Doc(CallerAssemblyLocation & "ValreRa.AlbeMex.User.Desk" & IIf(RadioButton1.Checked, ".wwdq", ".wwdsp"))
            If RadioButton1.Checked Then
                lobjDeskFile.Str(lstrForm, "EditRichTextBox1.Text") = TextBox3.Text.Trim
                lobjDeskFile.Str(lstrForm, "TextBox1.Text") = TextBox2.Text.Trim
            Else
                lobjDeskFile.Str(lstrForm, "TextBox1.Text") = TextBox3.Text.Trim
                lobjDeskFile.Str(lstrForm, "TextBox2.Text") = TextBox2.Text.Trim
                SprocParamsDataGrid1.SaveParams(lobjDeskFile)
            End If
            lobjDeskFile.Int(lstrForm, "DataReturnTypeComboBox1.SelectedIndex") = DataReturnTypeComboBox1.SelectedIndex
            lobjDeskFile.WriteToDisk()
            DataGrid1.DataSource = Nothing
            DataGrid1.CaptionText = ""
            mobjDeskFileProxy.Execute(lobjDeskFile.FileOrPathFileName)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A table or data set fills the grid; a scalar, identity, row count or procedure return value
    ''' is shown in its caption.
    ''' </summary>
    Private Sub mobjDeskFileProxy_Returned(ByVal Result As Object) Handles mobjDeskFileProxy.DataTableReturn, mobjDeskFileProxy.DataSetReturn, mobjDeskFileProxy.ScalarValueReturn, mobjDeskFileProxy.RowsAffectedReturn, mobjDeskFileProxy.IdentityReturn, mobjDeskFileProxy.StoredProcedureReturn
        Try
            If TypeOf Result Is DataTable OrElse TypeOf Result Is DataSet Then
                DataGrid1.DataSource = Result
            Else
                DataGrid1.CaptionText = CStr(Result)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Messages "

    Private Sub mobjProxy_Message(ByVal What As String) Handles mobjProxy.Message, mobjProxy.Warning, WWDChannelsControl1.Message
        RaiseMessage(What)
    End Sub

    Private Sub mobjProxy_Exception(ByVal Ex As Exception) Handles mobjProxy.Exception, WWDChannelsControl1.Exception
        RaiseException(Ex)
    End Sub

    Private Sub mobjProxy_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProxy.ExceptionMessage
        RaiseException(Message, ExceptionType)
    End Sub

    Private Sub mobjProxy_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProxy.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

#End Region

End Class
