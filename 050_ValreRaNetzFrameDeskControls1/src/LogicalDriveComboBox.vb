' Fills a combo box with logical drive entries from a lazily created Available object, asking for
' disk info according to mbooIncludeDiskInfo, which starts as True. When the user picks an entry,
' the text before its first colon becomes a Char and is raised through DriveSelected. Errors in
' the constructor, load and selection handlers go to RaiseException, and the base Exception event
' is forwarded to Xception.Handler.
Option Explicit On 
Option Strict On

Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Syztem

<Serializable()> _
Public Class LogicalDriveComboBox
    Inherits UserControlZ


    'Method For Available Class
    '------------------------------------------------------'
    Private WithEvents mobjAvailable As Available
    '------------------------------------------------------'
    Private mbooIncludeDiskInfo As Boolean = True
    Public Event DriveSelected(ByVal Drive As Char)


#Region " Constructors "

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        Try
            Me.InitializeComponent()
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

#End Region


#Region " IncludeDiskInfo "

    Private Property IncludeDiskInfo() As Boolean
        Get
            Return mbooIncludeDiskInfo
        End Get
        Set(ByVal Value As Boolean)
            mbooIncludeDiskInfo = Value
        End Set
    End Property

#End Region


#Region " SelectedIndexChanged "
    Private Sub SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim chrSplit() As Char = {":"c}
        Try
            If Me.ComboBox1.SelectedItem Is Nothing Then Exit Sub
            ' Splitting on ':' means an entry like "C:\ ..." gives "C" as the first piece.
            Dim ArrayOfWords() As String = Me.ComboBox1.SelectedItem.ToString.Split(chrSplit)
            ' A String-to-Char conversion keeps only the first character, so the "C" piece becomes
            ' 'C'.
            Dim k As Char = CType(ArrayOfWords(0), Char)
            RaiseEvent DriveSelected(k)
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub
#End Region


#Region " Available "
    Private ReadOnly Property Available() As Available
        Get
            ' The Available object is created on first use and then reused for later calls.
            If Me.mobjAvailable Is Nothing Then Me.mobjAvailable = New Available
            Return Me.mobjAvailable
        End Get
    End Property
#End Region


#Region " LogicalDriveComboBox_Load "
    Private Sub LogicalDriveComboBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' mbooIncludeDiskInfo is passed directly; the private IncludeDiskInfo property wraps
            ' the same field.
            Me.ComboBox1.Items.AddRange(Available.LogicalDrives(Me.mbooIncludeDiskInfo))
        Catch ex As Exception
            Me.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Receives the base control's Exception event and passes the exception to the shared
    ''' Xception.Handler.
    ''' </summary>
    Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
        Xception.Handler(Ex)
    End Sub
#End Region

End Class
