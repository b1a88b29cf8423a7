' Shows a media series as an editable grid of media file, play mode and locator type. SetGUI must
' be called first, because it defines the three columns and the dropdown choices before filling
' rows from the named section of the document. Failures are not thrown to the caller; their
' message is left in ErrorMessage.
Option Strict On
Option Explicit On

Imports ValreRa.NetzFrame.Data.Memory
Imports ValreRa.NetzFrame.Desk.Controls1


Partial Public Class MediaSeriesDataGrid
  Inherits DataZGrid

  ' Error Description
  '----------------------------------------------------------------------------------------------------
  Public ErrorMessage As String

#Region " Initialize Section "

  Public Sub New()
    MyBase.New()

    Me.InitializeComponent()

  End Sub

#End Region

#Region " GUI Set Up Section "

  ' Init GUI 
  '--------------------------------------------------------------------------------------------------
  ' Desc: We will set up our gui here
  Public Sub SetGUI(ByVal Doc As NetzFrame.Data.HardDrive.Doc, ByVal MediaSeriesName As String)

    Try

      ' Initialize our columns
      '--------------------------------------------------------------------------
      Dim lColumns As New DataGridColumns()
      lColumns.Add("Media File", GetType(String), "")
      lColumns.Add("Play Mode", GetType(String), "")
      lColumns.Add("Locator Type", GetType(String), "")

      AddColumns(lColumns)

      ' Add ComboBox dropdown items
      '--------------------------------------------------------------------------
      Dim lstrPts() As String = {"Normal", "Max"}
      Dim lstrPls() As String = {"Local", "Network"}

      ' The dropdowns attach to column indexes 1 and 2, which match the order of the columns added
      ' above: Play Mode and Locator Type.
      AddCellComboBox(lstrPts, 1)
      AddCellComboBox(lstrPls, 2)

      ' Column Headers
      '--------------------------------------------------------------------------
      MyBase.RowHeadersVisible = True
      MyBase.ColumnHeadersVisible = True

      ' Load Media Series
      '--------------------------------------------------------------------------
      LoadMediaSeries(Doc, MediaSeriesName)

    Catch lException As Exception
      Me.ErrorMessage = lException.Message
    End Try
  End Sub

#End Region

#Region " Media Us "

  ' Load Media Series
  '-------------------------------------------------------------------------------------
  Private Sub LoadMediaSeries(ByVal Doc As NetzFrame.Data.HardDrive.Doc, ByVal MediaSeriesName As String)
    Try
      ' When the section is missing, the method returns early and leaves the columns with no rows.
      Dim lCortex As Cortex = Doc.SectionCortex(MediaSeriesName, Cortex.SortType.None)
      If lCortex Is Nothing Then Return
      Dim lTable As New DataTable
      lTable = Me.DataTable
      Dim lNeuron As Neuron
      Dim lDataTableRowz As DataRow
      Dim lstrPs() As String
      While Not lCortex.EOC
        lNeuron = lCortex.NextItem
        ' Each element stores its settings as one string, so key a.mp3 with value Normal;Network
        ' gives the row a.mp3, Normal, Network. Any value without exactly one semicolon, such as
        ' Normal alone, throws, which ends the load and records the message.
        lstrPs = CStr(lNeuron.Ob).Split(";"c)
        If lstrPs.Length <> 2 Then
          Throw New System.Exception("String array lstrPs has incorrect number of elements.")
        End If
        lDataTableRowz = lTable.NewRow()
        lDataTableRowz("Media File") = lNeuron.Key
        lDataTableRowz("Play Mode") = lstrPs(0)
        lDataTableRowz("Locator Type") = lstrPs(1)
        lTable.Rows.Add(lDataTableRowz)
      End While
      Me.DataTable = lTable
    Catch lException As Exception
      Me.ErrorMessage = lException.Message
    End Try
  End Sub

#End Region

End Class
