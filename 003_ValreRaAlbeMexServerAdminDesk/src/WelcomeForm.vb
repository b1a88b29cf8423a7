Imports ValreRa.NetzFrame.Desk
Imports ValreRa.AlbeMex.Client.Shared.Desk

''' <summary>
''' Welcome MDI child whose link opens the home page browser form.
''' </summary>
Public NotInheritable Class WelcomeForm

#Region " Contructors "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' In this constructor a failure in InitializeComponent is reported rather than thrown. The
    ''' form can then exist partly built.
    ''' </summary>
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New(CallerAssemblyLocation)

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        Catch ex As Exception
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " LinkLabel1 "

    ''' <summary>
    ''' ShowDialog blocks, so this form takes no input until the home page form closes.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Using myValreRaHomeBrowserForm As New ValreRa.NetzFrame.Desk.ValreRaHomeBrowserForm
                myValreRaHomeBrowserForm.ShowDialog()
            End Using

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Form Loaded "

    Private Sub Form_Loaded() Handles MyBase.Loaded
        Try
            'Set the necessary properties
            'TopMost
            Me.TopMost = False

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

#Region " Warning "

    Private Sub Warning_Handler(ByVal Message As String) Handles MyBase.Warning
        Try
            'The Form_Warning_Handler("Message") Event is raised by the parent form after instantiation of this 
            'child form and you do need to check for number value of variables here or elsewhere.

            'Do not call methods or run code here, run it the Form_Paint or Form_Loaded() Events

        Catch ex As Exception
            'Let the user know what went wrong.
            MyBase.RaiseException(ex)
        End Try
    End Sub

#End Region

End Class
