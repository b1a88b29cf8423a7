''' <summary>
''' Welcome screen whose only control is a link to the home page.
''' </summary>
Public NotInheritable Class WelcomeForm

#Region "Constructors"
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub
#End Region

#Region "Methods"
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Opened modally, so the welcome screen waits until the browser form closes.
            Using WelcomeForm As New NetzFrame.Desk.ValreRaHomeBrowserForm(CallerAssemblyLocation)
                WelcomeForm.ShowDialog()
            End Using
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region


End Class
