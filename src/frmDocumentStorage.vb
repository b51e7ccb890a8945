' Lists the stored documents attached to one reference record in a grid, and keeps unsaved changes
' in a buffer keyed by document ID until Save writes them. Initialise looks up the reference type
' ID, builds the grid and its context menu, then calls RefreshData, which loads the rows for the
' current reference and empties the buffers. The menu handlers read the selected grid row into a
' cls_DocumentStorage and open frmDocumentStorage_Maintain to add, edit or view it. Add and edit
' write an accepted result to both the buffer and the grid row. Save walks the buffer inside one
' transaction, unless the caller already holds one, and picks insert, update or delete for each
' entry from the sign of its key and its deleted flag.
Option Explicit On

Imports SystemPublicInterface
Imports DBConnector
Imports System.IO


Partial Public Class frmDocumentStorage
    ''' <summary>
    ''' Buffer of pending changes keyed by document ID. Entries are added only by the add, edit and
    ''' delete handlers, so Save writes nothing for rows that were merely loaded. Save treats a key
    ''' above zero as an existing record and any other key as a new one.
    ''' </summary>
    Private _typDocumentStorage As New Dictionary(Of Long, cls_DocumentStorage)
    ''' <summary>
    ''' Holds each record as it stood before its first edit. Save passes it to UpdateDocumentStorage
    ''' as the prior state for every positive key that is not deleted. Entries are added only in
    ''' mnuEdit_Click, and RefreshData clears them with the buffer.
    ''' </summary>
    Private _typDocumentStorage_Original As New Dictionary(Of Long, cls_DocumentStorage)
    ''' <summary>
    ''' Filled in Initialise from the parameter lookup. A value below 1 makes
    ''' ValidateReferenceDetail fail, which blocks Save.
    ''' </summary>
    Private _lReferenceID As Long
    Private _lReferenceTypeID As Long
    ''' <summary>
    ''' Used as the lookup value in the first Initialise overload, so it must be set before that
    ''' call.
    ''' </summary>
    Private _eDocStorageRefType As eDocumentStorageReferenceType = eDocumentStorageReferenceType.None
    ''' <summary>
    ''' Handed to InitialiseGrid, so a new value only takes effect if it is set before Initialise.
    ''' </summary>
    Private _sGridConfigName As String = "frmDocumentStorage"
    'local variable(s) to hold property value(s)
    Private _dbcConnector As iDatabaseInterface     'local const for connection to database
    Private _chlHandler As CentralHandlerLibrary.Handler
    Private _prmParam As New ManageParameters.clsManageParameters  'local const for parameter manager
    Private _typConnection As DBStructure.clsConnectionVars
    ''' <summary>
    ''' In View mode, Initialise passes False as the fourth AddNewMenu argument for the add, edit
    ''' and delete entries.
    ''' </summary>
    Private _eMode As ICS_Enums.enumFormOpeningMode = ICS_Enums.enumFormOpeningMode.AddNew

    Public Property Mode() As ICS_Enums.enumFormOpeningMode
        Get
            Return _eMode
        End Get
        Set(ByVal eMode As ICS_Enums.enumFormOpeningMode)
            _eMode = eMode
        End Set

    End Property

    Private Sub mnuSaveToLocalDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' GetSelectedDocumentStorageID returns 0 when no row is selected or the read fails, so
            ' 0 means there is nothing to act on.
            Dim lDocStorageID As Long = GetSelectedDocumentStorageID()
            If lDocStorageID = 0 Then Exit Sub

            Dim sExt As String
            With ofdSaveAsDialog
                .FileName = GetSelectedDocumentStorageFilename()

                sExt = Path.GetExtension(.FileName)

                ' The filter is built from the stored name's extension. For "report.pdf" it reads
                ' ".pdf|*.pdf|All Files (*.*)|*.*", so the first entry is labelled with the bare
                ' extension.
                .Filter = Path.GetExtension(.FileName) & "|" & "*" & sExt & "|" & "All Files (*.*)|*.*"

                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Uses only the ID and the chosen path. Unlike ViewSelectedDocumentContent, it
                    ' does not check the buffer for replaced content.
                    clsDocumentStorage.SaveFileToLocalDisk(lDocStorageID, .FileName, _typConnection)
                End If
            End With

        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub mnuViewFileContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ViewSelectedDocumentContent()
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub mnuView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ViewSelectedDocument()
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Read the record before deletion, because DeleteSelectedDocumentStorage removes the
            ' grid row, after which the current row index no longer points at it.
            Dim typDoc As cls_DocumentStorage = GetDocumentStorage()

            If DeleteSelectedDocumentStorage() Then
                ' The entry is flagged rather than dropped, so Save can issue a delete for a key
                ' above zero. A flagged entry whose key is not above zero is skipped by Save.
                typDoc._IsDeleted = True
                _typDocumentStorage(typDoc.ID) = typDoc
            End If

        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation with the row's description in message "DocumentStorage_2", with No as
    ''' the default button. Only the DataTable row is removed; the database is not touched until
    ''' Save. Returns False when there is no table, no current row, the answer is No, or an error
    ''' occurs.
    ''' </summary>
    Private Function DeleteSelectedDocumentStorage() As Boolean
        Dim bSuccessful As Boolean = False
        Try
            Dim dvListing As DataView = grdListing.DataSource
            If dvListing.Table Is Nothing Then GoTo exit_function
            If grdListing.CurrentRowIndex < 0 Then GoTo exit_function

            Dim sDescription As String
            With grdListing
                sDescription = .Item(.CurrentRowIndex, .ColIndex("Description")).ToString
            End With


            If _chlHandler.MLMsg_Handler("DocumentStorage_2", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, sDescription) = MsgBoxResult.Yes Then
                With dvListing
                    ' Uses the grid's current index as the table row index, the same mapping that
                    ' GetDocumentStorage and SetDocumentStorageToGrid rely on.
                    .Table.Rows.RemoveAt(grdListing.CurrentRowIndex)
                    bSuccessful = True
                End With
            End If

        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
exit_function:
        Return bSuccessful
    End Function

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' RefreshData also discards every unsaved buffer entry and snapshot.
            RefreshData()
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim lDocStorageID As Long = GetSelectedDocumentStorageID()
            If lDocStorageID = 0 Then Exit Sub

            With New frmDocumentStorage_Maintain
                .ConnectionObject = _typConnection
                .ReferenceTypeID = _lReferenceTypeID
                .ReferenceID = ReferenceID
                .ID = lDocStorageID

                ' The maintain form gets a clone, so a cancelled dialog leaves typOriginal
                ' unchanged for the snapshot below.
                Dim typOriginal As cls_DocumentStorage = GetDocumentStorage()
                .DocumentStorage = typOriginal.Clone

                .Mode = ICS_Enums.enumFormOpeningMode.Edit

                ' Only the first snapshot per ID is kept. After two edits before Save,
                ' UpdateDocumentStorage still gets the record as it was loaded, not the result of
                ' the first edit. The snapshot is stored before the dialog opens, so it is kept
                ' even if the edit is cancelled.
                If Not _typDocumentStorage_Original.ContainsKey(.ID) Then
                    _typDocumentStorage_Original(.ID) = typOriginal
                End If

                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The key is the ID the maintain form holds after the dialog closes. The row
                    ' is rewritten in place at the current index.
                    _typDocumentStorage(.ID) = .DocumentStorage
                    SetDocumentStorageToGrid(.DocumentStorage, grdListing.CurrentRowIndex)
                End If
            End With
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' No reference or ID is passed to the maintain form. Save stamps the reference on every entry,
    ''' and treats the returned key as new when it is not above zero.
    ''' </summary>
    Private Sub mnuAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            With New frmDocumentStorage_Maintain
                .ConnectionObject = _typConnection
                .DocumentStorage = New cls_DocumentStorage
                .Mode = ICS_Enums.enumFormOpeningMode.AddNew

                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    _typDocumentStorage(.ID) = .DocumentStorage
                    SetDocumentStorageToGrid(.DocumentStorage, -1)
                End If
            End With
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' A negative index appends a new row; any other index overwrites that existing row. The last
    ''' four columns are display values only and are not read back by GetDocumentStorage.
    ''' </summary>
    Private Sub SetDocumentStorageToGrid(ByVal typDocStorage As cls_DocumentStorage, ByVal iRowIndex As Integer)
        Try
            Dim dr As DataRow
            Dim dvListing As DataView = grdListing.DataSource

            If dvListing.Table Is Nothing Then Exit Sub

            If iRowIndex < 0 Then
                dr = dvListing.Table.NewRow
            Else
                dr = dvListing.Table.Rows(iRowIndex)
            End If

            With typDocStorage
                dr("Active") = .Active
                dr("CategoryID") = .CategoryID
                dr("Description") = .Description
                dr("Filename") = .Filename
                dr("Filename_System") = .Filename_System
                dr("ID") = .ID
                dr("LastUpdated") = .LastUpdated
                dr("Notes") = .Notes
                dr("ReferenceID") = .ReferenceID
                dr("ReferenceTypeID") = .ReferenceTypeID
                dr("UserID") = .UserID
                dr("VersionNo") = .VersionNo

                dr("CategoryCode") = ._CategoryCode
                dr("CategoryDesc") = ._CategoryDesc
                dr("Username") = ._Username
                dr("ActiveDesc") = ._ActiveDesc
            End With

            If iRowIndex < 0 Then dvListing.Table.Rows.Add(dr)
            ' AcceptChanges clears the DataTable's row states, so the table does not track pending
            ' changes. The buffer alone records what Save will write.
            dvListing.Table.AcceptChanges()

        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a blank cls_DocumentStorage when there is no table, no current row, or an error.
    ''' Only the twelve stored columns are copied; display columns and flags such as
    ''' _FileContent_Changed are not restored.
    ''' </summary>
    Private Function GetDocumentStorage() As cls_DocumentStorage
        Dim typDocumentStorage As New cls_DocumentStorage

        Try
            Dim dvListing As DataView = grdListing.DataSource
            If dvListing.Table Is Nothing Then GoTo exit_function
            If grdListing.CurrentRowIndex < 0 Then GoTo exit_function

            Dim typDoc As New cls_DocumentStorage
            With dvListing.Table.Rows(grdListing.CurrentRowIndex)
                typDoc.Active = .Item("Active")
                typDoc.CategoryID = .Item("CategoryID")
                typDoc.Description = .Item("Description")
                typDoc.Filename = .Item("Filename")
                typDoc.Filename_System = .Item("Filename_System")
                typDoc.ID = .Item("ID")
                typDoc.LastUpdated = .Item("LastUpdated")
                typDoc.Notes = .Item("Notes")
                typDoc.ReferenceID = .Item("ReferenceID")
                typDoc.ReferenceTypeID = .Item("ReferenceTypeID")
                typDoc.UserID = .Item("UserID")
                typDoc.VersionNo = .Item("VersionNo")
            End With
            ' The result is assigned only after every column has converted, so a failed conversion
            ' returns a blank record rather than a half-filled one.
            typDocumentStorage = typDoc
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
exit_function:
        Return typDocumentStorage
    End Function

    ''' <summary>
    ''' Reads the ID through the grid's cell accessor rather than the DataTable. Callers treat the
    ''' fallback value 0 as "nothing selected".
    ''' </summary>
    Private Function GetSelectedDocumentStorageID() As Long
        Dim lReturnID As Long = 0
        Try
            Dim iRow As Integer = grdListing.CurrentRowIndex
            If iRow < 0 Then GoTo exit_function

            With grdListing
                lReturnID = .Item(iRow, .ColIndex("ID"))
            End With
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try

exit_function:
        GetSelectedDocumentStorageID = lReturnID
    End Function

    ''' <summary>
    ''' Returns an empty string when no row is selected or the read fails.
    ''' </summary>
    Private Function GetSelectedDocumentStorageFilename() As String
        Dim sReturn As String = ""
        Try
            Dim iRow As Integer = grdListing.CurrentRowIndex
            If iRow < 0 Then GoTo exit_function

            With grdListing
                sReturn = .Item(iRow, .ColIndex("Filename"))
            End With
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try

exit_function:

        GetSelectedDocumentStorageFilename = sReturn
    End Function

    Public Property ReferenceID() As Long
        Get
            Return _lReferenceID
        End Get
        Set(ByVal iNewValue As Long)
            _lReferenceID = iNewValue
        End Set
    End Property

    Public Property ReferenceType() As eDocumentStorageReferenceType
        Get
            Return _eDocStorageRefType
        End Get
        Set(ByVal eNewValue As eDocumentStorageReferenceType)
            _eDocStorageRefType = eNewValue
        End Set
    End Property

    Public Property GridConfigName() As String
        Get
            Return _sGridConfigName
        End Get
        Set(ByVal sNewValue As String)
            _sGridConfigName = sNewValue
        End Set
    End Property

    ''' <summary>
    ''' The type ID is checked before the reference ID, so only the first failure's message is
    ''' shown.
    ''' </summary>
    Private Function ValidateReferenceDetail() As Boolean
        Dim bValid As Boolean = False

        Try
            If _lReferenceTypeID < 1 Then
                _chlHandler.MLMsg_Handler("DocumentStorage_5", MsgBoxStyle.Critical)
                GoTo exit_function
            End If

            If ReferenceID < 1 Then
                _chlHandler.MLMsg_Handler("DocumentStorage_1", MsgBoxStyle.Critical)
                GoTo exit_function
            End If

            bValid = True
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try

exit_function:

        Return bValid
    End Function

    Public Function Save(ByVal typConnection As DBStructure.clsConnectionVars, Optional ByVal bWithinTxn As Boolean = False) As Boolean
        Dim bSuccessful As Boolean = False
        Dim bTxnStarted As Boolean = False
        Try
            Dim typDocumentStorage As cls_DocumentStorage
            Dim bOK As Boolean = True
            'check that there are documents on the listing
            'as well as checking that the reference details
            'are valid (otherwise documents would be saved
            'orphanned.)
            If _typDocumentStorage.Count > 0 Then
                ' Validation and the transaction happen only when the buffer has entries. An empty
                ' buffer returns True without touching the database.
                If Not ValidateReferenceDetail() Then GoTo exit_function

                ' With bWithinTxn True the caller owns the transaction. Here bTxnStarted stays
                ' False, so neither a failure nor an exception causes this method to commit or
                ' roll back.
                If Not bWithinTxn Then
                    bTxnStarted = typConnection.dbcConnector.BeginTransaction
                    bOK = bTxnStarted
                    If Not bOK Then GoTo exit_function
                End If

                For Each iKey As Long In _typDocumentStorage.Keys
                    typDocumentStorage = _typDocumentStorage(iKey)

                    With typDocumentStorage
                        ' Every entry, deleted ones included, is stamped with the form's current
                        ' reference before it is written.
                        .ReferenceTypeID = _lReferenceTypeID
                        .ReferenceID = ReferenceID

                        ' New entries and entries with replaced content keep only the file name:
                        ' "C:\Docs\a.pdf" becomes "a.pdf".
                        If iKey < 0 OrElse ._FileContent_Changed Then
                            'clear the directory details from the filename, keep them in the system filename
                            .Filename = Path.GetFileName(.Filename)
                        End If
                    End With

                    ' Key above zero and deleted: delete. Key above zero, not deleted: update
                    ' against the first-edit snapshot. Other key, not deleted: insert. Other key,
                    ' deleted: nothing is sent and bOK is unchanged.
                    If iKey > 0 Then
                        If typDocumentStorage._IsDeleted Then
                            bOK = clsDocumentStorage.DeleteDocumentStorage(typDocumentStorage, typConnection)
                        Else
                            bOK = clsDocumentStorage.UpdateDocumentStorage(typDocumentStorage, _typDocumentStorage_Original(iKey), typConnection)
                        End If
                    ElseIf Not typDocumentStorage._IsDeleted Then
                        bOK = clsDocumentStorage.InsertDocumentStorage(typDocumentStorage, typConnection)
                    End If

                    ' The first failure stops the loop. Later entries are not sent, and the
                    ' transaction is rolled back if this call opened it.
                    If Not bOK Then
                        'no success - exit from the loop
                        Exit For
                    End If
                Next iKey

                If Not bWithinTxn Then
                    If bOK Then
                        bOK = typConnection.dbcConnector.CommitTransaction
                    Else
                        typConnection.dbcConnector.RollbackTransaction()
                    End If
                    ' Once a commit or rollback has been issued, this prevents the Catch block
                    ' from rolling back again.
                    bTxnStarted = False
                End If
            End If

            ' The buffer is left as it is on success; only RefreshData empties it.
            bSuccessful = bOK

        Catch ex As Exception
            ' Rolls back only a transaction this call started and has not yet finished.
            If bTxnStarted Then typConnection.dbcConnector.RollbackTransaction()
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
exit_function:
        Return bSuccessful
    End Function

    ''' <summary>
    ''' Order matters: connection variables are built before the type lookup, the grid is
    ''' initialised before its menus are added, and RefreshData runs last, after the reference
    ''' values are set.
    ''' </summary>
    Public Overloads Sub Initialise(ByVal lReferenceID As Long, _
                                    ByVal chlHandler As CentralHandlerLibrary.Handler, _
                                    ByVal eMode As ICS_Enums.enumFormOpeningMode)
        Try

            Me._eMode = eMode
            _dbcConnector = chlHandler.DatabaseObject
            _chlHandler = chlHandler
            _prmParam.CentralHandler = _chlHandler

            _typConnection = DBStructure.clsCommonFunctions.InitialiseConnectionVar(_chlHandler, _
                                                                                    _chlHandler.DatabaseObject, _
                                                                                    _chlHandler.MultiLingualObject, _
                                                                                    _prmParam)

            Dim lTypeID As Long = DBStructure.clsParamVar.GetID(_typConnection, "DOC_STORAGE_REF_TYPE", ReferenceType, ManageParameters.ReturnTypes.ID, False)
            ' A failed lookup only shows a message. The value is still stored, so the grid loads
            ' with it and ValidateReferenceDetail later blocks Save.
            If lTypeID < 1 Then _chlHandler.MLMsg_Handler("frmDocumentStorage_1", MsgBoxStyle.Critical, ReferenceType.ToString)
            _lReferenceTypeID = lTypeID
            ReferenceID = lReferenceID

            grdListing.InitialiseGrid(GridConfigName, _dbcConnector, _chlHandler)

            grdListing.AddNewMenu("Attach New File", "mnuDocumentStorage_New", "mnuDocumentStorage_New", _eMode <> ICS_Enums.enumFormOpeningMode.View, AddressOf mnuAddNew_Click, True, "")
            grdListing.AddNewMenu("View File Content", "mnuDocumentStorage_ViewFileContent", "mnuDocumentStorage_ViewFileContent", True, AddressOf mnuViewFileContent_Click, False, "")
            grdListing.AddNewMenu("Save File To Local Disk", "mnuDocumentStorage_SaveLocal", "mnuDocumentStorage_SaveLocal", True, AddressOf mnuSaveToLocalDisk_Click, True, "")
            ' The "-" entries with no handler split the menu into groups.
            grdListing.AddNewMenu("-", "", "", True, Nothing, False, "")
            grdListing.AddNewMenu("Edit File Information", "mnuDocumentStorage_Edit", "mnuDocumentStorage_Edit", _eMode <> ICS_Enums.enumFormOpeningMode.View, AddressOf mnuEdit_Click, True, "")
            grdListing.AddNewMenu("View File Information", "mnuDocumentStorage_View", "mnuDocumentStorage_View", True, AddressOf mnuView_Click, True, "")
            grdListing.AddNewMenu("Refresh", "mnuDocumentStorage_Refresh", "mnuDocumentStorage_Refresh", True, AddressOf mnuRefresh_Click, True, "")
            grdListing.AddNewMenu("-", "", "", True, Nothing, False, "")
            grdListing.AddNewMenu("Delete File", "mnuDocumentStorage_Delete", "mnuDocumentStorage_Delete", _eMode <> ICS_Enums.enumFormOpeningMode.View, AddressOf mnuDelete_Click, True, "")

            RefreshData()
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up only the connection objects and DBStructure's global variables. It does not set the
    ''' reference, the grid, the menus or load any data.
    ''' </summary>
    Public Overloads Sub Initialise(ByVal chlHandler As CentralHandlerLibrary.Handler, _
                                    ByVal dbcConnector As iDatabaseInterface)

        Try
            _dbcConnector = dbcConnector
            _chlHandler = chlHandler
            _prmParam.CentralHandler = _chlHandler
            _typConnection = DBStructure.clsCommonFunctions.InitialiseConnectionVar(_chlHandler, _chlHandler.DatabaseObject, _chlHandler.MultiLingualObject, _prmParam)

            DBStructure.Mod_GlobalVariables.Initialise(_typConnection)

        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub RefreshData()
        Try
            ' Fills the %ReferenceTypeID% and %ReferenceID% placeholders the grid uses for its
            ' reload.
            grdListing.SQLVariables("%ReferenceTypeID%") = _lReferenceTypeID
            grdListing.SQLVariables("%ReferenceID%") = ReferenceID

            'refresh the grid
            grdListing.RefreshData(False)

            'remove any new (unsaved) records from the buffer
            _typDocumentStorage = New Dictionary(Of Long, cls_DocumentStorage)
            ' Both dictionaries are replaced together, so a later Save has nothing to write until
            ' new edits are made.
            _typDocumentStorage_Original = New Dictionary(Of Long, cls_DocumentStorage)

        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' With TopLevel False the form can be placed inside another container as a child control.
        ' Visible is set here because such a form is not shown through Show or ShowDialog.
        Me.TopLevel = False

        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Opens the maintain form in View mode with the row's data. There is no clone and no buffer
    ''' entry, and the dialog result is ignored. Because it reads from the grid, it shows unsaved
    ''' edits that were already written back to the row.
    ''' </summary>
    Public Sub ViewSelectedDocument()
        Try
            Dim lDocStorageID As Long = GetSelectedDocumentStorageID()
            If lDocStorageID = 0 Then Exit Sub

            With New frmDocumentStorage_Maintain
                .ConnectionObject = _typConnection
                .ReferenceTypeID = _lReferenceTypeID
                .ReferenceID = ReferenceID
                .ID = lDocStorageID
                .DocumentStorage = GetDocumentStorage()

                .Mode = ICS_Enums.enumFormOpeningMode.View
                .ShowDialog(Me)
            End With
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub ViewSelectedDocumentContent()
        Try
            Dim lDocStorageID As Long = GetSelectedDocumentStorageID()
            If lDocStorageID = 0 Then Exit Sub

            Dim sFileName As String
            Dim sDirectory As String = System.IO.Path.GetTempPath
            ' Adds a trailing separator so the directory and file name can be joined by simple
            ' concatenation.
            If Not sDirectory.EndsWith("\") Then sDirectory &= "\"
            sFileName = GetSelectedDocumentStorageFilename()

            ' If the content was replaced, the Filename column still holds the full source path,
            ' because Save strips the directory only when writing. Clearing sDirectory opens, for
            ' example, "C:\Docs\a.pdf" directly. A key above zero with unchanged content is first
            ' written to the temp folder under its file name. Any other key, such as an unsaved
            ' new record, also uses the name as it stands.
            If lDocStorageID > 0 AndAlso _typDocumentStorage.ContainsKey(lDocStorageID) AndAlso _typDocumentStorage(lDocStorageID)._FileContent_Changed Then
                '  need to load from the filestream not from the original document storage value
                sDirectory = ""
            ElseIf lDocStorageID > 0 Then
                clsDocumentStorage.SaveFileToLocalDisk(lDocStorageID, sDirectory & sFileName, _typConnection)
            Else
                sDirectory = ""
            End If

            ' If the file is not found, nothing is shown and no error is raised.
            If System.IO.File.Exists(sDirectory & sFileName) Then
                ' The path is wrapped in quotes so that names containing spaces reach
                ' Process.Start as a single path.
                Diagnostics.Process.Start("""" & sDirectory & sFileName & """")
            End If
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
