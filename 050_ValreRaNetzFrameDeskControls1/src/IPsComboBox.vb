' Shows the machine's IP address strings, read from MachineIPaddressesStrings on the base control,
' in a combo box inside a group box, and exposes the trimmed text of both boxes.
Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class IPsComboBox
    Inherits UserControlZ

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Private Sub IPsComboBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Ips() As String = Me.MachineIPaddressesStrings
            ' With exactly one address, that address is also put in the edit text; with several,
            ' the text stays empty until the user picks one.
            If Ips.Length = 1 Then Me.ComboBox1.Text = Ips(0)
            Me.ComboBox1.Items.AddRange(Ips)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Public Property [Text]() As String
        Get
            ' The getter trims, so a value set with surrounding spaces reads back without them.
            Return Me.ComboBox1.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.ComboBox1.Text = Value
        End Set
    End Property

    Public Property BoxText() As String
        Get
            Return Me.GroupBox1.Text.Trim
        End Get
        Set(ByVal Value As String)
            Me.GroupBox1.Text = Value
        End Set
    End Property

End Class
