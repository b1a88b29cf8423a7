' A combo box whose list comes from a text file embedded in this assembly, held in a data
' collection, and whose validation checks the typed text against that collection. A subclass calls
' LoadData, which reads the header and the entries into the collection and hands it to Strings at
' the chosen index. When the base raises Validating, the text is looked up with Find. A match
' raises Found and then Validating with the matched data string. A miss sends a failed result if
' MustBeInData is set, and otherwise passes the typed text on through Validating, flagged as not a
' data string. The collection's NotFound event is forwarded as this control's own NotFound.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports ValreRa.NetzFrame.Desk.Controls0
Imports ValreRa.NetzFrame.Desk.Controls4
Imports ValreRa.NetzFrame.Data.Collections0
Imports ValreRa.NetzFrame.Data.Com
Imports ValreRa.NetzFrame.Data.Validation

#End Region

#Region " Namespace "

#Region " Collection Combo Box "

Public Class CollectionComboBox : Inherits ValidatingColorCaptionBoxedComboBox

#Region " Custom Code "

#Region " Events "

  Public Event Found(ByVal DataString As String)
  Public Event Validating(ByVal aText As String, ByVal ValidationResult As ValidationResultMessageWrapper, ByVal IsDataString As Boolean)
  Public Event NotFound()

#End Region

#Region " Constructors "

  Public Sub New()

    MyBase.New()
    InitializeComponent()

  End Sub

#End Region

#Region " Properties "

  ''' <summary>
  ''' Created along with the control and declared WithEvents so its NotFound event reaches the
  ''' handler below; LoadData fills this same instance and passes it to Strings.
  ''' </summary>
  Private WithEvents mobjDataCollection As New Base

  Private mbooMustBeInData As Boolean

  Public Property MustBeInData() As Boolean
    Get
      Return mbooMustBeInData
    End Get
    Set(ByVal Value As Boolean)
      mbooMustBeInData = value
    End Set
  End Property

  Public ReadOnly Property DataCollection(Optional ByVal aIndex As Short = -1S) As Base
    Get
      Return mobjDataCollection
    End Get
  End Property

  Public ReadOnly Property DataHeader() As String
    Get
      Try
        If Not mobjDataCollection Is Nothing Then Return mobjDataCollection.Header
        Return Nothing
      Catch ex As Exception
        RaiseException(ex)
      End Try
    End Get
  End Property

#End Region

#Region " Methods "

  ''' <summary>
  ''' Adds the entries of a data file that ships in this assembly (a header line, then one
  ''' comma-separated entry a line) to the collection, and lists the ShowIndex field of every entry.
  ''' </summary>
  Protected Sub LoadData(ByVal DataFileName As String, Optional ByVal ShowIndex As Short = 1S)
    Try
      ' The resource name is the fixed namespace prefix plus the file name, so a data file must be
      ' embedded under that prefix; if it isn't, the stream is Nothing, the reader constructor
      ' throws, and the error goes to RaiseException.
      Using objReader As New System.IO.StreamReader(GetType(CollectionComboBox).Assembly.GetManifestResourceStream("ValreRa.NetzFrame.Desk.Controls5." & DataFileName))
        mobjDataCollection.Header = objReader.ReadLine()
        ' Peek returns -1 only at the end of the stream, so every line after the header is added,
        ' blank ones included.
        Do While objReader.Peek >= 0
          mobjDataCollection.Add(objReader.ReadLine())
        Loop
      End Using
      Me.Strings(ShowIndex) = mobjDataCollection
    Catch ex As Exception
      RaiseException(ex)
    End Try
  End Sub

#End Region

#Region " Events Methods "

#End Region

#End Region

#Region " Handlers "

#End Region

#Region " Event Handlers "

  Private Sub mobjDataCollection_NotFound() Handles mobjDataCollection.NotFound

    Try
      RaiseEvent NotFound()
    Catch ex As Exception
      RaiseException(ex)
    End Try

  End Sub

  Private Sub MeValidating(ByVal aText As String, ByVal ValidationResult As ValidationResultMessageWrapper) Handles MyBase.Validating

    Try
      Dim lresResult As New Result
      Dim lstrDataString As String
      ' Find gives Nothing when the text is not in the collection; otherwise its result is what
      ' Found and Validating pass on instead of the raw text.
      lstrDataString = mobjDataCollection.Find(aText)
      If Not lstrDataString Is Nothing Then
        RaiseEvent Found(lstrDataString)
        RaiseEvent Validating(lstrDataString, ValidationResult, True)
      Else

        ' The result fails only when an entry from the list is required; for example, with
        ' MustBeInData False an unknown text still counts as a success.
        lresResult.Succeeded = Not mbooMustBeInData
        If mbooMustBeInData Then

          lresResult.Message = "Type or select an item included in list."
          ValidationResult.Send(lresResult)

        Else

          lresResult.Message = "Not found in list, will use value entered."
          RaiseEvent Validating(aText, ValidationResult, False)

        End If

      End If
    Catch ex As Exception
      RaiseException(ex)
    End Try

  End Sub

#End Region

End Class

#End Region


#End Region
