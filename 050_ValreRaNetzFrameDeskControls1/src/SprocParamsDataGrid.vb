' A grid for editing stored-procedure parameters, with five columns: Name, Value, Type, Size and
' Direction. SetGUI puts drop-down lists on the Type and Direction cells; which type names are
' offered depends on the database product. LoadParams reads the "CurrentSPparams" section of a Doc
' into the grid. SaveParams writes each non-empty row back as one semicolon-joined string keyed by
' its row index. Either call remembers the Doc, so later edits in the added cell controls mark it
' as changed. Errors are passed to DataZGrid.RaiseException rather than thrown, so failing calls
' return the default value for their type.
Option Strict On

Imports ValreRa.NetzFrame.Syztem.Xception
Imports ValreRa.NetzFrame.Data.Memory

Public NotInheritable Class SprocParamsDataGrid
    Inherits ValreRa.NetzFrame.Desk.Controls1.DataZGrid

''' <summary>
''' Turns the Cortex section into grid rows. Its Exception event is passed on to the grid's handler.
''' </summary>
Private WithEvents mobjParamsDataTable As Data.Base.Objects.ParamsDataTable
    ''' <summary>
    ''' Stays Nothing until LoadParams or SaveParams gets a Doc, so edits made before then flag
    ''' nothing.
    ''' </summary>
    Private mobjDoc As Data.HardDrive.Doc

    Private Sub mobjParamsDataTable_Exception(ByVal Ex As System.Exception) Handles mobjParamsDataTable.Exception
        ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(Ex)
    End Sub

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' ?This call is required by the Windows Form Designer.

        'Instantiated.
        mobjParamsDataTable = New Data.Base.Objects.ParamsDataTable

        Try
            InitializeComponent()

            ' The column order is fixed: SetGUI uses indexes 2 (Type) and 4 (Direction), and
            ' ConcatParams reads indexes 0 to 4.
            Dim lobjDataGridColumns As ValreRa.NetzFrame.Desk.Controls1.DataGridColumns = New ValreRa.NetzFrame.Desk.Controls1.DataGridColumns

            lobjDataGridColumns.Add("Name", GetType(String), "")
            lobjDataGridColumns.Add("Value", GetType(String), "")
            lobjDataGridColumns.Add("Type", GetType(String), "")
            lobjDataGridColumns.Add("Size", GetType(Integer), CInt(0))
            lobjDataGridColumns.Add("Direction", GetType(String), "")

            AddColumns(lobjDataGridColumns)

        Catch ex As Exception
            RaiseException(ex)
        End Try

        ' ?Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Must run after construction so the columns exist; column 4 gets the direction names and
    ''' column 2 gets the type names for the product.
    ''' </summary>
    Public Overloads Sub SetGUI(ByVal aDatabaseProductType As ValreRa.NetzFrame.Data.Base.Objects.DatabaseProductType)
        Try
            AddCellComboBox(ParamDirections, 4)
            AddCellComboBox(DataTypes(aDatabaseProductType), 2)

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the type-name list for a product family. For None or an unknown value the exception is
    ''' caught here, the handler runs, and the function returns Nothing.
    ''' </summary>
    Private Function DataTypes(ByVal aDatabaseProductType As ValreRa.NetzFrame.Data.Base.Objects.DatabaseProductType) As String()

        Try
            Select Case aDatabaseProductType
                Case Data.Base.Objects.DatabaseProductType.SQL2008, Data.Base.Objects.DatabaseProductType.SQL2005, Data.Base.Objects.DatabaseProductType.SQL2000, Data.Base.Objects.DatabaseProductType.SQL97
                    Return ValreRa.NetzFrame.Data.Base.Objects.TypeGen.SQLDB
                Case Data.Base.Objects.DatabaseProductType.Oracle9i, Data.Base.Objects.DatabaseProductType.Oracle7_3_4_5, Data.Base.Objects.DatabaseProductType.Oracle8_0_4_5
                    Return ValreRa.NetzFrame.Data.Base.Objects.TypeGen.OracleDB
                Case Data.Base.Objects.DatabaseProductType.DB2
                    Return ValreRa.NetzFrame.Data.Base.Objects.TypeGen.DB2DB
                Case Data.Base.Objects.DatabaseProductType.Access2003, Data.Base.Objects.DatabaseProductType.Excel
                    Return ValreRa.NetzFrame.Data.Base.Objects.TypeGen.OLEDB
                Case ValreRa.NetzFrame.Data.Base.Objects.DatabaseProductType.None
                    Throw New System.Exception("DatabaseProductType.None error.")
                Case Else
                    Throw New System.Exception("DatabaseProductType error.")
            End Select
        Catch ex As Exception
            ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the four names in enum order; the enum's ToString gives member names such as "Input"
    ''' and "ReturnValue".
    ''' </summary>
    Private Function ParamDirections() As String()
        Dim TypeNames(3) As String
        Try
            TypeNames(0) = CType(ParameterDirection.Input, System.Enum).ToString
            TypeNames(1) = CType(ParameterDirection.InputOutput, System.Enum).ToString
            TypeNames(2) = CType(ParameterDirection.Output, System.Enum).ToString
            TypeNames(3) = CType(ParameterDirection.ReturnValue, System.Enum).ToString
            Return TypeNames

        Catch ex As Exception
            ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Clears the grid. With a Doc it also deletes the stored section; with Nothing it only clears
    ''' the grid.
    ''' </summary>
    Public Overloads Sub Reset(ByRef Doc As Data.HardDrive.Doc)
        Try

            MyBase.DataTable.Rows.Clear()

            If Doc Is Nothing = False Then Doc.Delete("CurrentSPparams")

        Catch ex As Exception
            ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns how many rows were loaded. It returns 0 when the section does not exist, and also
    ''' returns 0 when Doc is Nothing, because that exception is caught and the function falls
    ''' through.
    ''' </summary>
    Public Function LoadParams(ByRef Doc As Data.HardDrive.Doc) As Integer
        Try
            If Doc Is Nothing = False Then
                Me.mobjDoc = Doc
                MyBase.DataTable.Rows.Clear()

                Dim lobjMyOleDbParamsCortex As ValreRa.NetzFrame.Data.Memory.Cortex
                lobjMyOleDbParamsCortex = Doc.SectionCortex("CurrentSPparams", ValreRa.NetzFrame.Data.Memory.Cortex.SortType.SortedByKey)
                If lobjMyOleDbParamsCortex Is Nothing Then Return 0

                ' The existing table is passed in and the returned table replaces it, so the grid
                ' keeps its column layout.
                MyBase.DataTable = Me.mobjParamsDataTable.LoadParams(lobjMyOleDbParamsCortex, MyBase.DataTable)

                Return MyBase.DataTable.Rows.Count
            End If
            Throw New System.Exception("Doc is nothing.")
        Catch ex As Exception
            ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole section. Rows that give an empty string are skipped, so the keys can have
    ''' gaps: rows 0 and 2 filled with row 1 empty are saved under "0" and "2".
    ''' </summary>
    Public Sub SaveParams(ByRef Doc As Data.HardDrive.Doc)
        Try

            If Doc Is Nothing = False Then

                Me.mobjDoc = Doc
                'Delete the current params.
                Doc.Delete("CurrentSPparams")

                Dim lint32Count As Integer
                Dim lstrRow As String

                'Save a collection of params for each row.
                For lint32Count = 0 To MyBase.DataTable.Rows.Count - 1
                    lstrRow = ConcatParams(lint32Count, 4)
                    If lstrRow = "" = False Then
                        'Set the current Params Collection
                        Doc.Str("CurrentSPparams", lint32Count.ToString) = lstrRow
                    End If

                Next

            Else
                Throw New System.Exception("Doc is nothing.")
            End If

        Catch ex As Exception
            ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
        End Try
    End Sub

    Private Function ConcatParams(ByVal RowIndex As Integer, ByVal EndCount As Short) As String

        Dim i As Integer
        Dim result As String
        Try
            result = ""

            For i = 0 To EndCount

                Try
                    result = result & Me.Item(RowIndex, i).ToString & ";"
                    'to avoid the ";" assignment.
                    If result = ";" Then Return ""

                Catch ex As Exception
                    ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
                    ' If any cell cannot be read, the whole row gives "" and is skipped.
                    Return ""
                End Try

            Next

            ' TrimEnd removes every trailing ";", so trailing empty cells are dropped too:
            ' "@id;;;;" becomes "@id".
            Return result.TrimEnd(CChar(";"))
        Catch ex As Exception
            ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
        End Try
    End Function

#End Region

#Region " Event Handlers "

''' <summary>
''' Marks the remembered Doc as changed whenever an added cell control's text changes, so unsaved
''' edits can be detected.
''' </summary>
Private Sub SprocParamsDataGrid_AddedControlTextChanged() Handles MyClass.AddedControlTextChanged
	Try
		If mobjDoc is nothing = false then mobjDoc.Changed=True
		
	Catch ex As Exception
       ValreRa.NetzFrame.Desk.Controls1.DataZGrid.RaiseException(ex)
    End Try
End Sub


#End Region

End Class
