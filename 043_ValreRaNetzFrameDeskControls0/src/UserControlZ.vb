' Gives derived user controls a way to turn their own failures and notices into events. Each
' guarded handler and getter catches exceptions and passes them to a RaiseException overload; if
' no handler is attached to that overload's event, the report goes nowhere. Environment facts come
' from Syztem.Environment through protected properties, and each returns the default of its type
' after reporting a failure. Load marks the control as loaded, and the first Enter after it raises
' the protected Entered event once, which gives derived controls a hook that runs after loading.
' Keys, drill flags and GetControll let outside code identify this control and map it to another
' one.
Option Explicit On
Option Strict On

Imports ValreRa.NetzFrame.Syztem


'''<exclude />
'''<exclude />
<Serializable()> _
Public Class UserControlZ
    Inherits System.Windows.Forms.UserControl
    Implements Desk.Controls.IDrill, IUnique, IId

    Protected Delegate Sub EnteredEventHandler()
    Public Delegate Sub WarningEventHandler(ByVal Message As String)
    Public Delegate Sub ExceptionMessagesEventHandler(ByVal Messages As System.Collections.Specialized.StringCollection)
    Public Delegate Sub ExceptionMessageEventHandler(ByVal Message As String, ByVal ExceptionType As ExceptionType)
    Public Delegate Sub ExceptionEventHandler(ByVal Ex As Exception)
    Public Delegate Sub ExceptionReflectionEventHandler(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object)
    Public Delegate Sub ExceptionURLEventHandler(ByVal ErrorPageURL As String)
    Public Delegate Sub MessageEventHandler(ByVal What As String)
    Public Delegate Sub Message2EventHandler(ByVal What As String, ByVal What2 As String)
    Public Delegate Sub Message3EventHandler(ByVal What As String, ByVal What2 As String, ByVal What3 As String)

    Public Event Warning As WarningEventHandler
    Public Event ExceptionMessages As ExceptionMessagesEventHandler
    Public Event ExceptionMessage As ExceptionMessageEventHandler
    Public Event Message2 As Message2EventHandler
    Public Event Message3 As Message3EventHandler
    Public Event ExceptionReflection As ExceptionReflectionEventHandler
    Public Event ExceptionURL As ExceptionURLEventHandler
    Public Event Exception As ExceptionEventHandler
    Protected Event Entered As EnteredEventHandler
    Public Event Message As MessageEventHandler

    ''' <summary>
    ''' Only the string constructor sets this. With the parameterless constructor it stays Nothing,
    ''' and every read of CallerAssemblyLocation then raises Warning.
    ''' </summary>
    Private mstrCallerAssemblyLocation As String
    ''' <summary>
    ''' One-shot flag: Load sets it True and the first Enter after that clears it, so Entered fires
    ''' once per Load rather than on every focus.
    ''' </summary>
    Private mbooLoaded As Boolean

#Region "    Methods: Constructors..."
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal CallerAssemblyLocation As String)
        MyBase.New()
        mstrCallerAssemblyLocation = CallerAssemblyLocation
    End Sub
#End Region

#Region "       Event Handlers..."
    Private Sub UserControlZ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Font is an ambient property in Windows Forms, so child controls that set no font of
            ' their own take this Arial font as well.
            Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            mbooLoaded = True
        Catch ex As Exception
            ' If Load fails before the flag is set, mbooLoaded stays False and the next Enter
            ' raises no Entered.
            RaiseException(ex)
        End Try
    End Sub
    Private Sub UserControlZ_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        Try
            If mbooLoaded Then
                RaiseEvent Entered()
                mbooLoaded = False
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "        Properties..."
    Protected ReadOnly Property CallerAssemblyLocation() As String
        Get
            Try
                ' A missing or empty value raises Warning but is still returned, so callers get
                ' Nothing or an empty string rather than an exception.
                If mstrCallerAssemblyLocation Is Nothing Or mstrCallerAssemblyLocation = "" Then
                    RaiseEvent Warning("mstrCallerAssemblyLocation is nothing.")
                End If
                Return mstrCallerAssemblyLocation
            Catch ex As Exception
                ' After reporting, the getter ends without a Return and yields Nothing. Every
                ' guarded getter below behaves the same way and yields the default of its own
                ' type.
                RaiseException(ex)
            End Try
        End Get
    End Property

    Protected ReadOnly Property OSType() As OSType
        Get
            Try
                Return Syztem.Environment.OSType
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

#Region "           From: SYZTEM.Environment..."
    Protected ReadOnly Property AssemblyPublicKeyToken() As String
        Get
            Try
                Return Syztem.Environment.AssemblyPublicKeyToken
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    Protected ReadOnly Property MachineDomainName() As String
        Get
            Try
                Return Syztem.Environment.MachineDomainName
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Protected ReadOnly Property MachineIPaddress() As Net.IPAddress
        Get
            Try
                Return Syztem.Environment.MachineIPaddress
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    Protected ReadOnly Property MachineIPaddresses() As Net.IPAddress()
        Get
            Try
                Return Syztem.Environment.MachineIPaddresses
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    Protected ReadOnly Property MachineIPaddressesStrings() As String()
        Get
            Try
                Return Syztem.Environment.MachineIPaddressesStrings
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Protected ReadOnly Property UserName(Optional ByVal WithDomain As Boolean = False) As String
        Get
            Try
                Return Syztem.Environment.UserName(WithDomain)
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
    Protected ReadOnly Property UserDomain() As String
        Get
            Try
                Return Syztem.Environment.UserDomain
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property
#End Region

#End Region

#Region "        Keys and drill (the C# desk controls of 062 find and key their controls by these)..."
    ''' <summary>
    ''' Raised by GetControll: a handler hands back the control that this one stands for.
    ''' </summary>
    Public Event GetControl As Events.VoidToutEventHandler(Of Control)

    ''' <summary>
    ''' False keeps Drill from searching this control and its children.
    ''' </summary>
    Public Property DrillMe() As Boolean = True Implements Desk.Controls.IDrill.DrillMe
    Public Property Guid() As String = String.Empty Implements IUnique.Guid
    Public Property Mapped() As Boolean Implements IUnique.Mapped
    Public Property Id() As UInteger Implements IId.Id

    ''' <summary>
    ''' Name, Id and Tag joined with no separator: Name "box", Id 1 and Tag "Server" give "box1Server".
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            ' The & operator turns the UInteger Id into decimal text. A Nothing Tag and an
            ' empty-string Tag both add nothing, so those two cases give the same key.
            Return Name & Id & If(Tag Is Nothing, "", Tag.ToString)
        End Get
    End Property

    ''' <summary>
    ''' The control that the GetControl handler hands back, as T; Nothing when there is no handler
    ''' or the control is no T.
    ''' </summary>
    Public Function GetControll(Of T As Class)() As T
        Dim lobjItem As Control = Nothing
        RaiseEvent GetControl(lobjItem)
        Return TryCast(lobjItem, T)
    End Function
#End Region

#Region "    Methods..."
    ''' <summary>
    ''' Under Mono a Validating that another box cancelled can leave this box's ActiveControl
    ''' naming that box's control, as in a box that follows a refusing box in tab order; on
    ''' focus this box then selects its own first control instead.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' &H7 is the Win32 WM_SETFOCUS message. Contains is true only for descendants, so an
        ' ActiveControl outside this control's own tree triggers the reselection.
        If m.Msg = &H7 AndAlso ActiveControl IsNot Nothing AndAlso Not Contains(ActiveControl) Then
            ' With no starting control and forward order, this selects the first tab stop among
            ' nested children without wrapping. The Return then skips the base handling of the
            ' focus message.
            SelectNextControl(Nothing, True, True, True, False)
            Return
        End If
        MyBase.WndProc(m)
    End Sub

    Protected Sub RaiseWarning(ByVal Message As String)
        RaiseEvent Warning(Message)
    End Sub

    ''' <summary>
    ''' This overload is Overridable so derived controls can route plain exceptions elsewhere. The
    ''' base version only raises Exception, which does nothing when no handler is attached.
    ''' </summary>
    Protected Overridable Sub RaiseException(ByVal Ex As Exception)
        RaiseEvent Exception(Ex)
    End Sub

    ''' <summary>
    ''' A call such as RaiseException(ex, True) binds to this Boolean overload, not to the Object
    ''' overload below. True sends the exception straight to Xception.Handler, and no Exception
    ''' handler sees it.
    ''' </summary>
    Protected Overridable Sub RaiseException(ByVal Ex As Exception, ByVal LaunchValreRaErrorReport As Boolean)
        If LaunchValreRaErrorReport Then
            Xception.Handler(Ex)
        Else
            RaiseEvent Exception(Ex)
        End If
    End Sub

    ''' <summary>
    ''' Sends the exception and the object involved on the separate ExceptionReflection event, which
    ''' handlers of Exception do not receive.
    ''' </summary>
    Protected Sub RaiseException(ByVal Ex As Exception, ByVal BustedObjectToReflect As Object)
        RaiseEvent ExceptionReflection(Ex, BustedObjectToReflect)
    End Sub
    ''' <summary>
    ''' Carries a text description with a category such as ExceptionType.ValidationError, and goes
    ''' out on ExceptionMessage.
    ''' </summary>
    Protected Sub RaiseException(ByVal Message As String, ByVal ExceptionType As ExceptionType)
        RaiseEvent ExceptionMessage(Message, ExceptionType)
    End Sub
    Protected Sub RaiseException(ByVal Messages As System.Collections.Specialized.StringCollection)
        RaiseEvent ExceptionMessages(Messages)
    End Sub

    ''' <summary>
    ''' A single string binds here and goes out as ExceptionURL, while a string paired with an
    ''' ExceptionType goes to ExceptionMessage.
    ''' </summary>
    Protected Sub RaiseException(ByVal ErrorPageURL As String)
        RaiseEvent ExceptionURL(ErrorPageURL)
    End Sub
    ''' <summary>
    ''' Each message overload raises its own event according to its argument count, so a listener on
    ''' Message hears only the one-string form.
    ''' </summary>
    Protected Sub RaiseMessage(ByVal What As String)
        RaiseEvent Message(What)
    End Sub
    Protected Sub RaiseMessage(ByVal What As String, ByVal What2 As String)
        RaiseEvent Message2(What, What2)
    End Sub
    Protected Sub RaiseMessage(ByVal What As String, ByVal What2 As String, ByVal What3 As String)
        RaiseEvent Message3(What, What2, What3)
    End Sub
#End Region
End Class
