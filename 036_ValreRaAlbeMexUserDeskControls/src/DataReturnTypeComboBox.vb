''' <summary>
''' Fills a drop-down with the kinds of result a database call can return. The list depends on
''' whether the call is a query or a stored procedure, and on the database product. SetItems clears
''' the list, then either fills it from one of two default lists or adds its own entries, and
''' finally restores the selection by index. AllowPerfTest can append one extra entry afterwards.
''' Each failure goes to RaiseException, which writes it to the event log and passes it to the
''' framework handler.
''' </summary>
Public NotInheritable Class DataReturnTypeComboBox

    ''' <summary>
    ''' Chooses which branch of SetItems builds the list, and so which set of entries is offered.
    ''' </summary>
    Public Enum UseFor
        Query
        StoredProcedure
    End Enum

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Callers identify entries by position, not by text. CurrentIndex is applied after the list is
    ''' rebuilt, so the same index can name a different entry for a different product. An exception,
    ''' including one from an index the new list cannot take, is caught and sent to RaiseException
    ''' instead of reaching the caller.
    ''' </summary>
    Public Sub SetItems(ByVal UseFor As UseFor, ByVal DBProdType As NetzFrame.Data.base.Objects.DatabaseProductType, ByVal CurrentIndex As Int16)
        Try
            Me.Items.Clear()
            If UseFor = UseFor.Query Then
                Select Case DBProdType
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.Access
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.Oracle
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.SQLDesktop
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.SQLServer
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.OleDB
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.DB2
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.DB2ISeries
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.DB2PC
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.MySQL
                        SetItemsDefaultForQuery()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.PostgreSQL
                        SetItemsDefaultForQuery()
                    ' Informix queries get the default list without Identity. For example, index 3
                    ' means Rows Affected here but Identity for the products that use
                    ' SetItemsDefaultForQuery.
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.Informix
                        Me.Items.Add("Nothing")
                        Me.Items.Add("Data Table")
                        Me.Items.Add("Data Set")
                        Me.Items.Add("Rows Affected")
                        Me.Items.Add("Scalar Value")
                    ' An unset product, or one not listed above, gets a single Error. entry, so
                    ' index 0 is the only real entry afterwards.
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.NotSet
                        Me.Items.Add("Error.")
                    Case Else
                        Me.Items.Add("Error.")
                End Select
            ElseIf UseFor = UseFor.StoredProcedure Then
                Select Case DBProdType
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.Access
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.Oracle
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.SQLDesktop
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.SQLServer
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.OleDB
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.DB2
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.DB2ISeries
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.DB2PC
                        SetItemsDefaultForSproc()
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.MySQL
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.PostgreSQL
                        SetItemsDefaultForSproc()
                    ' For Informix stored procedures the list holds only Nothing.
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.Informix
                        Me.Items.Add("Nothing")
                    Case NetzFrame.Data.base.Objects.DatabaseProductType.NotSet
                        Me.Items.Add("Error.")
                    Case Else
                        Me.Items.Add("Error.")
                End Select
            End If
            ' Runs after every branch, so an index that fit the previous list may not fit the new
            ' one.
            Me.SelectedIndex = CurrentIndex
        Catch ex As System.Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order of these entries fixes the index of each return type, from 0 for Nothing to 5 for
    ''' Scalar Value.
    ''' </summary>
    Private Sub SetItemsDefaultForQuery()
        Try
            Me.Items.Add("Nothing")
            Me.Items.Add("Data Table")
            Me.Items.Add("Data Set")
            Me.Items.Add("Identity")
            Me.Items.Add("Rows Affected")
            Me.Items.Add("Scalar Value")
        Catch ex As System.Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stored procedures get only the first three query entries, at the same indexes 0 to 2, so
    ''' those indexes mean the same in both modes.
    ''' </summary>
    Private Sub SetItemsDefaultForSproc()
        Try
            Me.Items.Add("Nothing")
            Me.Items.Add("Data Table")
            Me.Items.Add("Data Set")
        Catch ex As System.Exception
            RaiseException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends to the end of whatever list is present, so it must be set after SetItems, which
    ''' clears the list. False adds nothing and removes nothing. Setting True twice adds the entry
    ''' twice.
    ''' </summary>
    Public WriteOnly Property AllowPerfTest() As Boolean
        Set(ByVal Value As Boolean)
            Try
                If Value = True Then
                    Me.Items.Add("Perfomance Test")
                End If
            Catch ex As System.Exception
                RaiseException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Shared, so every member reports failures the same way. If logging or the handler itself
    ''' fails, that new exception is logged and handled in the same way. A failure at that second
    ''' stage is not caught and reaches the caller.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal ex As System.Exception)
        Try
            EventLog.WriteEntry("ValreRa.AlbeMex.User.Desk.Controls.DataReturnTypeComboBox", ex.Message, EventLogEntryType.Error)
            NetzFrame.Syztem.Xception.Handler(ex)
        Catch exin As System.Exception
            EventLog.WriteEntry("ValreRa.AlbeMex.User.Desk.Controls.DataReturnTypeComboBox", exin.Message, EventLogEntryType.Error)
            NetzFrame.Syztem.Xception.Handler(exin)
        End Try
    End Sub

End Class

''' <summary>
''' Null comes first, so it is the value a field of this type holds before it is assigned. The other
''' members pair HTTP or HTTPS with an off, success or failure state.
''' </summary>
Public Enum GUISet
    [Null]
    HTTP_OFF
    HTTP_OK
    HTTP_Failed
    HTTPS_OFF
    HTTPS_OK
    HTTPS_Failed
End Enum
