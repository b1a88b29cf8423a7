''' <summary>
''' Edits the named media series held in a resource-locator document. On load the combo box is
''' filled from the document's section list, and choosing or adding a name fills the grid with that
''' series' rows. OK and Apply rewrite the series named in the combo box from the grid, then call
''' the base handlers. Delete drops the series from the document, the grid and the list. Button1
''' opens a MediaForm for the series named in the combo box.
''' </summary>
Public Class PublishForm

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String)
        ' With only the caller location given, the default resource-locator file name is used.
        MyBase.New(CallerAssemblyLocation, "New-Media-Desk-Resource-Locator.dzrl")
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal CallerAssemblyLocation As String, ByVal ResourceLocatorFileName As String)
        MyBase.New(CallerAssemblyLocation, ResourceLocatorFileName)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub
#End Region

#Region " Methods "
    Private Sub PublishForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            MyBase.Tag = "P"
            ComboBox1.Items.AddRange(Library.MediaSeriesList(Doc.SectionList))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub OcaButtons1_OK() Handles OcaButtons1.OK
        ' The typed text is used rather than the selected item, so a new name not yet in the list
        ' is still saved, and it is saved before the base OK handling runs.
        SaveMediaSeries(ComboBox1.Text.Trim())
        MyBase.OK_Event()
    End Sub
    Private Sub OcaButtons1_Apply() Handles OcaButtons1.Apply
        SaveMediaSeries(ComboBox1.Text.Trim)
        MyBase.Apply_Event()
    End Sub
    Private Sub OcaButtons1_Cancel() Handles OcaButtons1.Cancel
        MyBase.Cancel_Event()
    End Sub

    Private Sub SaveMediaSeries(ByVal MediaSeriesName As String)
        Try
            ' Delete runs before the loop, so the stored series is rebuilt from the rows the grid
            ' holds now.
            Doc.Delete(MediaSeriesName)
            Dim I, N As Integer
            ' N is the last row index; an empty grid gives -1, so the loop is skipped.
            N = MediaSeriesDataGrid1.DataTable.Rows.Count - 1
            For I = 0 To N
                Dim M1 As String = MediaSeriesDataGrid1.DataTable.Rows(I).Item(0).ToString
                Dim M2 As String = MediaSeriesDataGrid1.DataTable.Rows(I).Item(1).ToString
                Dim M3 As String = MediaSeriesDataGrid1.DataTable.Rows(I).Item(2).ToString
                ' Each row is keyed by its first column; for example, a row ("K", "x", "y") stores
                ' "x;y" under key "K".
                Doc.Str(MediaSeriesName, M1) = Params(M2, M3)
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Function Params(ByVal P1 As String, ByVal P2 As String) As String
        ' Empty parts still keep the separator, so "" and "" give ";".
        Params = P1 & ";" & P2
    End Function
#End Region

#Region " User Events "
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The document is written before Test is raised, so listeners get a file name that
            ' points at the saved contents.
            Doc.WriteToDisk()
            RaiseEvent Test(Doc.FileName(False))
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            ' When the selection is cleared, SelectedItem is Nothing, so ToString throws and the
            ' catch reports it.
            Dim MediaSeriesName As String = ComboBox1.SelectedItem.ToString()
            MediaSeriesDataGrid1.SetGUI(Doc, MediaSeriesName)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub AdButtons1_Add() Handles AdButtons1.Add
        Try
            ' Blank or whitespace-only names are ignored.
            If ComboBox1.Text.Trim = "" Then Exit Sub
            ' Items.Add does not check for an existing entry with the same text.
            ComboBox1.Items.Add(ComboBox1.Text.Trim)
            MediaSeriesDataGrid1.SetGUI(Doc, ComboBox1.Text.Trim)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    Private Sub AdButtons1_Delete() Handles AdButtons1.Delete
        Try
            If ComboBox1.Text.Trim = "" Then Exit Sub
            Doc.Delete(ComboBox1.Text.Trim)
            ' The grid is cleared directly because the deleted series has no rows left to show.
            MediaSeriesDataGrid1.DataTable.Rows.Clear()
            ComboBox1.Items.Remove(ComboBox1.Text.Trim)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The child form gets the document's file name and the typed series name, not the
            ' selected item.
            Dim MF As New MediaForm(CallerAssemblyLocation, Doc.FileOrPathFileName, ComboBox1.Text.Trim)
            ShowChildFormInFrame(MF, False)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
#End Region

#Region "Events"
    Public Event Test(ByVal ResourceLocatorFileName As String)
#End Region


End Class
