Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Desk.Controls0

Namespace NetzFrame.Desk.Controls4

    ''' <summary>
    ''' Re-Usable ComboBox for showing a Month and Now Future Years combined. 
    ''' Can substituted with your own DLL of your choice.
    ''' </summary>
    <Serializable()> _
    Public Class MonthYearNowFutureComboBox

        ''' <summary>
        ''' InitializeComponent builds the month combo and the year combo with HowManyFutureYears =
        ''' 5, both inside GroupBox1.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' GroupBox1 Caption of the GroupBox, very similar to a label.
        ''' </summary>
        ''' <remarks>
        ''' Can easily be altered and re-skinned for particular use.
        ''' </remarks>
        Public Property Caption() As String
            Get
                ' The caption is not stored separately. It lives only in GroupBox1.Text, which the
                ' designer leaves empty until it is set.
                Return GroupBox1.Text
            End Get
            Set(ByVal Value As String)
                GroupBox1.Text = Value
            End Set
        End Property

        Private Sub MonthYearNowFutureComboBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
            Try
                ' Both inner combos have their selection length cleared, so neither keeps
                ' highlighted text after focus leaves the control.
                MonthComboBox1.ComboBox1.SelectionLength = 0
                YearNowFutureComboBox1.ComboBox1.SelectionLength = 0
            Catch Ex As Exception
                RaiseException(Ex)
            End Try
        End Sub

#Region " MonthYearNowFutureComboBox High Lights How To have Cascading UserControls Events "

        ''' <summary>
        ''' Delegate for the Custom Event within a Custom Control
        ''' </summary>
        ''' <param name="Month">The String</param>
        ''' <remarks>
        ''' Wire with Event using:
        '''   <CODE>AddHandler X.MonthSelected, AddressOf YourSubName )</CODE>
        ''' </remarks>
        Delegate Sub MonthSelectedEventHandler(ByVal Month As String)

        ''' <summary>
        ''' Event MonthSelected Occurs when UserControl(MonthComboBox) raises its MonthSelected Event, 
        ''' which in turns cascade into also raising this as a custom event.
        ''' </summary>
        ''' <remarks>
        ''' Wire with Event using:
        '''   <CODE>AddHandler X.MonthSelected, AddressOf YourSubName )</CODE>
        ''' </remarks>
        Public Event MonthSelected As MonthSelectedEventHandler

        Private Sub MonthComboBox1_MonthSelected(ByVal Month As String) Handles MonthComboBox1.MonthSelected
            ' The month string is passed on unchanged, so outer handlers see exactly what
            ' MonthComboBox1 raised.
            RaiseEvent MonthSelected(Month)
        End Sub

        ''' <summary>
        ''' Delegate for the Custom Event within a Custom Control
        ''' </summary>
        ''' <param name="Month">The String</param>
        ''' <remarks>
        ''' Wire with Event using:
        '''   <CODE>AddHandler X.MonthSelectedEnglish, AddressOf YourSubName )</CODE>
        ''' </remarks>
        Delegate Sub MonthSelectedEnglishEventHandler(ByVal Month As String)

        ''' <summary>
        ''' Event MonthSelectedEnglish Occurs when UserControl(MonthComboBox) raises its MonthSelectedEnglish Event, 
        ''' which in turns cascade into also raising this as a custom event.
        ''' </summary>
        ''' <remarks>
        ''' Wire with Event using:
        '''   <CODE>AddHandler X.MonthSelectedEnglish, AddressOf YourSubName )</CODE>
        ''' </remarks>
        Public Event MonthSelectedEnglish As MonthSelectedEnglishEventHandler

        Private Sub MonthComboBox1_MonthSelectedEnglish(ByVal Month As String) Handles MonthComboBox1.MonthSelectedEnglish
            ' This relays the English month name event unchanged, in the same way as
            ' MonthSelected.
            RaiseEvent MonthSelectedEnglish(Month)
        End Sub

#End Region

#Region " MonthYearNowFutureComboBox High Lights How To have Cascading UserControls Error Messages "

        ''' <summary>
        ''' Relays the Message Events of the inner UserControls (YearNowFutureComboBox and MonthComboBox)
        ''' as the Message of this UserControl as a cascade effect.
        ''' </summary>
        Private Sub Combo_Message(ByVal What As String) Handles YearNowFutureComboBox1.Message, MonthComboBox1.Message
            ' Both inner combos share this handler, so the relayed message does not say which one
            ' raised it.
            Me.RaiseMessage(What)
        End Sub

        ''' <summary>
        ''' Relays the ExceptionMessage Events of the inner UserControls (YearNowFutureComboBox and MonthComboBox)
        ''' with their ExceptionType as a cascade effect.
        ''' </summary>
        Private Sub Combo__ExceptionMessage(ByVal Message As String, ByVal ExceptionType As Syztem.ExceptionType) Handles YearNowFutureComboBox1.ExceptionMessage, MonthComboBox1.ExceptionMessage
            ' The inner control's ExceptionType is kept, not replaced, when the error is re-raised
            ' from this control.
            Me.RaiseException(Message, ExceptionType)
        End Sub

        ''' <summary>
        ''' Handles Exceptions raised in this UserControlZ by passing them to the Xception Handler.
        ''' </summary>
        Private Sub Mybase_Exception(ByVal Ex As System.Exception) Handles MyBase.Exception
            ' Errors raised on this control itself end here at the shared Xception handler.
            Syztem.Xception.Handler(Ex)
        End Sub

#End Region

        ''' <summary>
        ''' A Private Sub tying a Valid Object Event to a Validation Function.
        ''' It relays the validated Text Property String of the MonthComboBox1
        ''' as the MonthValidated Event.
        ''' </summary>
        ''' <param name="Value"></param>
        Private Sub MonthComboBox1_ValidatedString(ByVal Value As String) Handles MonthComboBox1.ValidatedString
            ' Only text that has passed the month combo's validation reaches MonthValidated.
            RaiseEvent MonthValidated(Value)
        End Sub

#Region " YearNowFutureComboBox Accumulated Events "

        Public Event YearSelected As YearSelectedEventHandler
        Public Event MonthValidated As MonthValidatedEventHandler
        Public Event YearValidated As YearValidatedEventHandler

#Region " YearNowFutureComboBox Casting Into Custom MonthYearNowFutureComboBox Events "
        ''' <summary>
        ''' Values travel as strings, in the same form the inner combos pass them.
        ''' </summary>
        Delegate Sub YearSelectedEventHandler(ByVal Year As String)
        Delegate Sub MonthValidatedEventHandler(ByVal Month As String)
        Delegate Sub YearValidatedEventHandler(ByVal Year As String)
#End Region

#Region " YearNowFutureComboBox Raised Events "

        ''' <summary>
        ''' A Private Sub tying a Valid Object Event to a Validation Function.
        ''' It relays the validated Text Property String of the YearNowFutureComboBox1
        ''' as the YearValidated Event.
        ''' </summary>
        ''' <param name="Value"></param>
        Private Sub YearNowFutureComboBox1_ValidatedString(ByVal Value As String) Handles YearNowFutureComboBox1.ValidatedString
            ' Only text that has passed the year combo's validation reaches YearValidated.
            RaiseEvent YearValidated(Value)
        End Sub

#End Region

#End Region

    End Class

End Namespace
