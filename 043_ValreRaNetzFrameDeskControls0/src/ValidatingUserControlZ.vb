' A validating control that reports once, when a required instance has passed validation, and
' gives derived controls helpers to publish a validated value or a validation error.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ValreRa.NetzFrame.Syztem

'''<exclude />
'''<exclude />
<System.Serializable()> _
Public Class ValidatingUserControlZ

    Public Delegate Sub ValidatedStringEventHandler(ByVal Value As String)
    Public Delegate Sub ValidatedIntegerEventHandler(ByVal Value As Integer)
    Public Delegate Sub ValidatedObjectEventHandler(ByVal Value As Object)
    Public Delegate Sub RequiredValidatatedEventHandler(ByVal ControlName As String)
    Public Event RequiredValidatated As RequiredValidatatedEventHandler
    Public Event ValidatedInteger As ValidatedIntegerEventHandler
    Public Event ValidatedString As ValidatedStringEventHandler
    Public Event ValidatedObject As ValidatedObjectEventHandler

    ''' <summary>
    ''' Read by ValidatingControlsManager when it counts required controls, and read by
    ''' Me_Validated.
    ''' </summary>
    Private mbooIsRequired As Boolean
    Private mbooIsOptional As Boolean
    Private mbooFlag As Boolean

#Region "   Constructors..."
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region "       Properties..."
    Public Property IsRequired() As Boolean
        Get
            Return mbooIsRequired
        End Get
        Set(ByVal Value As Boolean)
            mbooIsRequired = Value
        End Set
    End Property
    Public Property IsOptional() As Boolean
        Get
            Return mbooIsOptional
        End Get
        Set(ByVal Value As Boolean)
            mbooIsOptional = Value
        End Set
    End Property
#End Region

#Region "       Event Handlers..."
    Private Sub Me_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Try
            ' mbooFlag is set after the first Validated whether or not the control is required.
            ' RequiredValidatated is therefore raised at most once per instance, and setting
            ' IsRequired to True after that first validation never raises it.
            If Not mbooFlag AndAlso IsRequired Then RaiseEvent RequiredValidatated(Me.Name)
            mbooFlag = True
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "           Others..."
    ''' <summary>
    ''' The overload is picked by the static type of the argument. A String goes to ValidatedString,
    ''' an Integer to ValidatedInteger, and anything typed as Object to ValidatedObject.
    ''' </summary>
    Protected Sub RaiseValidated(ByVal Value As String)
        RaiseEvent ValidatedString(Value)
    End Sub
    Protected Sub RaiseValidated(ByVal Value As Integer)
        RaiseEvent ValidatedInteger(Value)
    End Sub
    Protected Sub RaiseValidated(ByVal Value As Object)
        RaiseEvent ValidatedObject(Value)
    End Sub
    ''' <summary>
    ''' One error produces two events: first ExceptionMessage tagged ValidationError, then Message
    ''' with the same text.
    ''' </summary>
    Protected Sub RaiseValidationError(ByVal Message As String)
        RaiseException(Message, ExceptionType.ValidationError)
        RaiseMessage(Message)
    End Sub

    Private Sub MeException(ByVal Ex As Exception) Handles MyBase.Exception
        ' Sends failures caught in Me_Validated straight to Xception.Handler.
        ValreRa.NetzFrame.Syztem.Xception.Handler(Ex)
    End Sub
#End Region

End Class
