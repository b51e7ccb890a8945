' Edits one document-storage record held in memory. Load copies the record into the controls. Save
' copies the controls back into the record, reads the file's content from disk when needed, and
' closes the dialog with OK. The caller then reads DocumentStorage and ID. ConnectionObject must
' be assigned before Mode, because the Mode setter runs InitialiseForm, and both that method and
' every error handler here use the connection's handler.
Imports System.IO
Imports System.Reflection
Imports SystemPublicInterface
Imports ICS_Enums
Imports DBStructure
Imports DBConnector
Imports ManageParameters

Friend Class frmDocumentStorage_Maintain

#Region "Variables"

    Private _typDocumentStorage As New cls_DocumentStorage
    Private _eMode As enumFormOpeningMode = enumFormOpeningMode.ADD_NEW
    Private _typConnection As clsConnectionVars
    Private _lReferenceID As Long
    Private _lReferenceTypeID As Long
    Private _lID As Long
    ''' <summary>
    ''' The filename as loaded. txtFile_Leave compares the current text against it to decide whether
    ''' the file content has to be read again.
    ''' </summary>
    Private _sExistingFilename As String = ""

#End Region

#Region "Class Properties"

    Public Property ID() As Long
        Get
            ID = _lID
        End Get
        Set(ByVal Value As Long)
            _lID = Value
        End Set
    End Property

    Public Property Mode() As enumFormOpeningMode
        Get
            Mode = _eMode
        End Get
        Set(ByVal Value As enumFormOpeningMode)
            _eMode = Value
            ' InitialiseForm runs on every assignment of Mode. If the connection is still Nothing,
            ' even its Catch block cannot report the error.
            Call InitialiseForm()
        End Set
    End Property

    Public Property ReferenceID() As Long
        Get
            ReferenceID = _lReferenceID
        End Get
        Set(ByVal Value As Long)
            _lReferenceID = Value
        End Set
    End Property

    Public Property ReferenceTypeID() As Long
        Get
            ReferenceTypeID = _lReferenceTypeID
        End Get
        Set(ByVal Value As Long)
            _lReferenceTypeID = Value
        End Set
    End Property

    Public Property DocumentStorage() As cls_DocumentStorage
        Get
            DocumentStorage = _typDocumentStorage
        End Get
        Set(ByVal Value As cls_DocumentStorage)
            _typDocumentStorage = Value
        End Set
    End Property

    Public Property ConnectionObject() As clsConnectionVars
        Get
            ConnectionObject = _typConnection
        End Get
        Set(ByVal value As clsConnectionVars)
            _typConnection = value
        End Set
    End Property

#End Region


    Private Sub frmDocumentStorage_Maintain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' In view-only mode the controls are read-only and Save is hidden, so the dialog can
            ' only close through Exit, which returns No.
            If Mode = enumFormOpeningMode.VIEW_ONLY Then
                Call gcmlFunction.ChangeReadonlyForm(Me, True)
                btnSave.Visible = False
            End If

            Call LoadClassToForm()
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub LoadClassToForm()
        Try
            With _typDocumentStorage
                txtCategory.ID = .CategoryID
                txtCategory.PopulateDetails(0)
                txtDescription.Text = .Description
                txtFile.Text = .Filename
                txtNotes.Text = .Notes
                txtVersionNo.Text = .VersionNo
                ' A new record always starts with Active ticked, whatever the object holds. An
                ' existing record is ticked only when Active equals YES.
                If .Active = CInt(YesNoType.YES) OrElse Mode = enumFormOpeningMode.ADD_NEW Then
                    chkActive.Checked = True
                Else
                    chkActive.Checked = False
                End If
                ' Records the loaded name as the baseline for later change detection.
                _sExistingFilename = .Filename
            End With

        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Save() Then
                ' OK is set only when saving succeeds. A missing file or an exception leaves the
                ' dialog open so the user can correct it.
                DialogResult = DialogResult.OK
            End If
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            ' Exit returns No, so the caller can tell it apart from a successful save.
            DialogResult = Windows.Forms.DialogResult.No
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub InitialiseForm()
        Try
            ' The category control reports through the same central handler as the form.
            txtCategory.CentralHandler = _typConnection.chlHandler
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Function Save() As Boolean
        ' Starts as False, so any failure inside SaveFormToClass or an exception here returns
        ' False.
        Save = False
        Try
            If SaveFormToClass() Then
                Save = True
            End If
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Function

    Private Function SaveFormToClass() As Boolean
        SaveFormToClass = False
        Try

            With _typDocumentStorage
                If chkActive.Checked Then
                    .Active = CInt(YesNoType.YES)
                Else
                    .Active = CInt(YesNoType.NO)
                End If
                .CategoryID = txtCategory.ID
                .Description = txtDescription.Text
                .Filename = txtFile.Text
                ' The system filename is set to the same path the user entered.
                .Filename_System = txtFile.Text
                .Notes = txtNotes.Text
                If Me.Mode = enumFormOpeningMode.ADD_NEW Then
                    ' A new record gets a negative temporary key built from the clock, for example
                    ' Ticks 5000 gives ID -5000. The negative value is what the content check
                    ' below relies on to recognise an unsaved record.
                    .ID = Now.Ticks * -1
                Else
                    .ID = Me.ID
                End If
                .LastUpdated = Now
                .ReferenceID = Me.ReferenceID
                .ReferenceTypeID = Me.ReferenceTypeID

                .UserID = _typConnection.chlHandler.UserID
                .VersionNo = txtVersionNo.Text

                ' File content is read only for a new record or when the file was changed. An edit
                ' that keeps the same file skips the disk read. If the path no longer exists, a
                ' message is shown and the function returns False before ID is written back.
                If ._FileContent_Changed OrElse .ID < 0 Then
                    If Not File.Exists(txtFile.Text) Then
                        Call _typConnection.chlHandler.MLMsg_Handler("frmDocumentStorage_Maintain_1", MsgBoxStyle.Exclamation, New String() {txtFile.Text})
                        Exit Function
                    Else
                        ._FileContent = clsFile.GetLocalFile(txtFile.Text, _typConnection).FileContent
                    End If
                End If

                ' Populate the display values
                ._CategoryCode = txtCategory.Code
                ' Display-only fields are copied from the category control and the current user.
                ' The caller can then show the record without another lookup.
                ._CategoryDesc = txtCategory.Description
                ._Username = _typConnection.chlHandler.UserName
                ' Looks up the short description of the YES or NO code through the YESNO parameter
                ' list.
                ._ActiveDesc = clsParamVar.GetValue(_typConnection, "YESNO", ReturnTypes.LongCode, IIf(chkActive.Checked, YesNoType.YES, YesNoType.NO), ReturnTypes.ShortDesc, False, False)

                ' Return the key of the new record
                Me.ID = .ID

            End With

            ' Reached only when no exception occurred and the file check passed.
            SaveFormToClass = True
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Function

    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        Try
            With ofdOpenDialog
                .Filter = "All Files (*.*)|*.*"
                .FileName = txtFile.Text
                ' Cancelling keeps both the current path and the change flag as they were.
                If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                txtFile.Text = .FileName

                With Me._typDocumentStorage
                    ' Choosing a file through the dialog forces the content to be read again, even
                    ' if the same path was picked.
                    ._FileContent_Changed = True
                End With
            End With
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub txtFile_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFile.Leave
        Try
            With Me._typDocumentStorage
                ' Recomputes the flag on every exit from the text box, replacing any earlier
                ' value. The comparison ignores case and surrounding spaces, so " Doc.PDF" against
                ' "doc.pdf" counts as unchanged and the stored content is not read again.
                ._FileContent_Changed = (Trim(_sExistingFilename).ToLower <> Trim(txtFile.Text).ToLower)
            End With
        Catch Exp As Exception
            _typConnection.chlHandler.Err_Handler(MethodBase.GetCurrentMethod.Name, Exp, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
