Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Data.Screen

Namespace NetzFrame.Desk.Controls4

    ''' <summary>
    ''' ProductTypeComboBox Re-Usable ComboBox for choosing a Product Type.
    ''' </summary>
    <Serializable()> _
    Public Class ProductTypeComboBox

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            ' These three entries are added after InitializeComponent, so the list always holds
            ' them in this order, under the caption "Type".
            Items.Add("AlbeMex")
            Items.Add("WebzDesk")
            Items.Add("Support")
        End Sub

#Region " ProductTypeComboBox High Lights How To Have your own events in UserControlZ  "

        ''' <summary>
        ''' Delegate for ListPrice Event.
        ''' </summary>
        ''' <param name="Price">List Price of the selected Product</param>
        ''' <remarks>
        ''' Wire with Event using:
        '''   <CODE>AddHandler X.ListPrice, AddressOf YourSubName )</CODE>
        ''' </remarks>
        Delegate Sub ListPriceEventHandler(ByVal Price As Integer)

        ''' <summary>
        ''' Event ListPrice Occurs when the List Price of the selected Product is raised.
        ''' </summary>
        ''' <remarks>
        ''' Wire with Event using:
        ''' <CODE>AddHandler X.ListPrice, AddressOf YourSubName )</CODE>
        ''' </remarks> 
        Public Event ListPrice As ListPriceEventHandler

#End Region

        ''' <summary>
        ''' Use this method if you want to make a simple tool tip that 
        ''' will watch the combo selection, as the User moves selection, 
        ''' conditional statements can alter string for AdvancedToolTip 
        ''' </summary>
        ''' <param name="Texxt"></param>
        ''' <remarks></remarks>
        Private Sub PriceProduct(ByVal Texxt As String) Handles MyBase.TextChanged, MyBase.SelectedIndexChanged 'Can be used with ToolTip.SetToolTip Event
            Try
                ' The price is chosen from the trimmed Text of the combo. Text that matches no
                ' case raises no ListPrice event at all.
                Select Case Me.Text.Trim
                    Case "AlbeMex"
                        ' Prices are whole numbers because the delegate takes an Integer.
                        RaiseEvent ListPrice(375)
                    Case "WebzDesk"
                        RaiseEvent ListPrice(395)
                    Case "Support"
                        RaiseEvent ListPrice(75)
                End Select
            Catch Ex As Exception
                ' Errors are passed to RaiseException instead of being thrown, so they end in
                ' MeException below.
                RaiseException(Ex)
            End Try
        End Sub

        Private Sub MeException(ByVal Ex As System.Exception) Handles MyBase.Exception
            Syztem.Xception.Handler(Ex)
        End Sub
    End Class
End Namespace
