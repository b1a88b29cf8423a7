' Shows error details in a form built around an editable web control. Exceptions are formatted as
' text, optionally followed by the field values of an object read by reflection. Plain messages,
' message collections and error page addresses go straight to the control. Each Display overload
' catches its own failures and passes them to RaiseException. The control's error and message
' events are sent back through RaiseException and RaiseMessage.
Imports System.ComponentModel
Imports System.Text
Imports System.Reflection
Imports ValreRa.NetzFrame.Syztem

Namespace ValreRa.NetzFrame.Desk
    <Serializable()> Public Class ErrorForm

#Region "Constructors..."

        Public Sub New(ByVal CallerAssemblyLocation As String)
            MyBase.New(CallerAssemblyLocation)
            '
            'This call is required by the Windows Form Designer.
            '
            InitializeComponent()
        End Sub

#End Region

#Region "Public Interface"

        Public Overloads Sub Display(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object)
            Try
                ' ErrorMessage builds the header block. Reflected fields are appended only when an
                ' object is supplied, because GetFieldsValueAsString calls GetType on it without a
                ' Nothing check.
                Dim ErrMessage As String = ErrorMessage(Ex)

                If Not BustedObjectToReflect Is Nothing Then
                    ErrMessage = ErrMessage + GetFieldsValueAsString(BustedObjectToReflect)
                End If

                WebEditControl1.AppendText(ErrMessage)
            Catch Ex2 As Exception
                Me.RaiseException(Ex2)
            End Try
        End Sub

        Public Overloads Sub Display(ByVal Message As String)
            Try
                ' The enum name of Unspecified serves as the heading, so the message "Disk full"
                ' shows as "Unspecified : ", a CR LF pair, then "Disk full".
                WebEditControl1.AppendText(ExceptionType.Unspecified.ToString + " : " + ChrW(13) + ChrW(10) + Message)
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Sub

        Public Overloads Sub Display(ByVal ErrorPageURL As String, ByVal NavigateLocal As Boolean)
            Try
                If NavigateLocal Then
                    Me.WebEditControl1.NavigateLocal(ErrorPageURL, False)
                Else
                    Me.WebEditControl1.Navigate(ErrorPageURL)
                End If
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Sub

        Public Overloads Sub Display(ByVal Message As String, ByVal ExType As ExceptionType)
            Try
                ' Same layout as the single-string overload, but the heading is the name of the
                ' given ExType member.
                Dim ExMessage As String = ExType.ToString + " : " + ChrW(13) + ChrW(10) + Message

                WebEditControl1.AppendText(ExMessage)
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Sub

        Public Overloads Sub Display(ByVal Messages As System.Collections.Specialized.StringCollection)
            Try
                WebEditControl1.AppendText(Messages)
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Sub

        Private Function ErrorMessage(ByVal Exception As Exception) As String
            Try
                If Not Exception Is Nothing Then

                    ' Each section (source, message, stack trace, and target site when present) is
                    ' followed by this rule line and a CR LF pair.
                    Dim ErrorSeperator As String = "------------------------------------------------------------------------------------------------------------"
                    Dim sb As StringBuilder = New StringBuilder()
                    Dim EStack As String = "Stack Trace:  " + Exception.StackTrace + ChrW(13) + ChrW(10)

                    sb.Append("Source: " + Exception.Source + ChrW(13) + ChrW(10))
                    sb.Append(ErrorSeperator + ChrW(13) + ChrW(10))
                    sb.Append("Message: " + Exception.Message + ChrW(13) + ChrW(10))
                    sb.Append(ErrorSeperator + ChrW(13) + ChrW(10))
                    sb.Append(EStack)
                    sb.Append(ErrorSeperator + ChrW(13) + ChrW(10))


                    ' TargetSite can be Nothing, so that section is added only when it is set.
                    If Not Exception.TargetSite Is Nothing Then
                        sb.Append("Target Site:  " + Exception.TargetSite.ToString() + ChrW(13) + ChrW(10))
                        sb.Append(ErrorSeperator + ChrW(13) + ChrW(10))
                    End If

                    Return sb.ToString()
                Else
                    ' A Nothing exception yields this fixed text instead of a formatted block.
                    Return "No Exception To Parse"
                End If
            Catch Ex As Exception
                Me.RaiseException(Ex)
            End Try
        End Function

        Private Function GetFieldsValueAsString(ByVal BustedObjectToReflect As Object) As String
            Dim sb As StringBuilder = New StringBuilder()
            Try
                Dim ReflectionType As Type = BustedObjectToReflect.GetType()
                ' Both public and non-public instance fields are read; static fields are left out
                ' because Static is not among the flags.
                Dim RF As Reflection.FieldInfo() = ReflectionType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)

                Dim RefField As Reflection.FieldInfo
                Dim FieldValue As String
                Dim FieldName As String

                For Each RefField In RF
                    FieldName = "Field Name: " + RefField.Name
                    ' The field's current value on the object; a Nothing value gives an empty
                    ' string.
                    FieldValue = " " + Convert.ToString(RefField.GetValue(BustedObjectToReflect))
                    sb.Append(FieldName + FieldValue + ChrW(13) + ChrW(10))
                Next

                Dim ReflectName As String = ""

                ' Name is resolved late-bound at run time. If the object has no such member the
                ' access throws, and the catch below still returns the field lines built so far
                ' under an Incomplete heading.
                If Not BustedObjectToReflect.Name Is Nothing Then
                    ReflectName = IIf(Not CStr(BustedObjectToReflect.Name) Is Nothing, BustedObjectToReflect.Name, "")
                End If

                ' The result is a "Reflect : " heading carrying the name, then one "Field Name: x
                ' value" line per field.
                Return "Reflect : " + ReflectName + ChrW(13) + ChrW(10) + sb.ToString()
            Catch Ex As Exception
                Return "Reflect : Incomplete" + ChrW(13) + ChrW(10) + sb.ToString()
            End Try
        End Function

#End Region

        ''' <summary>
        ''' These handlers forward the web control's error events to the matching RaiseException
        ''' overload of this form, and its plain messages to RaiseMessage, centred.
        ''' </summary>
        Private Sub WebEditControl1_Exception(ByVal Ex As System.Exception) Handles WebEditControl1.Exception

            RaiseException(Ex)

        End Sub

        Private Sub WebEditControl1_ExceptionMessage(ByVal Message As String, ByVal ExceptionType As Syztem.ExceptionType) Handles WebEditControl1.ExceptionMessage

            RaiseException(Message, ExceptionType)

        End Sub

        Private Sub WebEditControl1_ExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles WebEditControl1.ExceptionMessages

            RaiseException(Messages)

        End Sub

        Private Sub WebEditControl1_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles WebEditControl1.ExceptionReflection

            RaiseException(Ex, BustedObjectToReflect)

        End Sub

        Private Sub WebEditControl1_ExceptionURL(ByVal ErrorPageURL As String) Handles WebEditControl1.ExceptionURL

            RaiseException(ErrorPageURL)

        End Sub

        Private Sub WebEditControl1_Message(ByVal What As String) Handles WebEditControl1.Message

            RaiseMessage(What, System.Windows.Forms.HorizontalAlignment.Center)

        End Sub

    End Class

End Namespace
