' Reads, inserts, updates and deletes rows of the DocumentStorage table and keeps the matching
' file on the server in step, writing an audit entry for each change. Reads build a SELECT with
' GetSQL_DocumentStorage plus a caller-supplied clause, fetch a DataSet and map rows into
' cls_DocumentStorage objects through Populate_DocumentStorage. Writes first build an audit
' description with SetAuditReference_Description, then run generated SQL through the connector's
' ExecTransaction, and only after the database step succeeds call the server interface to save or
' remove the file. Every method catches its own exceptions, reports them through the connection's
' handler and returns whatever result it had built, which starts as False, 0, an empty string, a
' new object or an empty list.
Imports DBStructure
Imports DBConnector


''' <summary>
''' All members are Shared and stateless; each one takes the connection wrapper, whose dbcConnector
''' runs the SQL and whose chlHandler supplies error and message display, multilingual text, the
''' current user and the server interface.
''' </summary>
Public Class clsDocumentStorage

#Region "Populate Function"
    ''' <summary>
    ''' Maps one row of the first table in the DataSet, chosen by lRow (default 0), into a new
    ''' cls_DocumentStorage. The column names read here must match the SELECT list in
    ''' GetSQL_DocumentStorage.
    ''' </summary>
    Public Shared Function Populate_DocumentStorage(ByVal dtsDataset As DataSet, ByVal typConnection As clsConnectionVars, Optional ByVal lRow As Long = 0) As SystemPublicInterface.cls_DocumentStorage
        Dim typDocumentStorage As New SystemPublicInterface.cls_DocumentStorage

        Try
            ' DatasetIsEmpty gives three outcomes. FALSE_TYPE means rows exist and the row is
            ' read. ERROR_TYPE is reported. The remaining case, an empty result, matches no
            ' branch, so the caller gets the blank object created above.
            Select Case typConnection.dbcConnector.DatasetIsEmpty(dtsDataset)
                Case DBConnector.TrueFalseErrorType.FALSE_TYPE
                    With dtsDataset.Tables(0).Rows(lRow)
                        ' ID, CategoryID, ReferenceTypeID, ReferenceID, Active and UserID are
                        ' assigned straight from the row, so a DBNull there raises an exception
                        ' and leaves the object only partly filled. The text columns use ToString,
                        ' which turns DBNull into an empty string.
                        typDocumentStorage.ID = .Item("ID")
                        typDocumentStorage.Description = .Item("Description").ToString
                        typDocumentStorage.Filename = .Item("Filename").ToString 
                        typDocumentStorage.Filename_System = .Item("Filename_System").ToString
                        typDocumentStorage.Notes = .Item("Notes").ToString 
                        typDocumentStorage.CategoryID = .Item("CategoryID") 
                        typDocumentStorage.ReferenceTypeID = .Item("ReferenceTypeID") 
                        typDocumentStorage.ReferenceID = .Item("ReferenceID") 
                        typDocumentStorage.VersionNo = .Item("VersionNo").ToString
                        typDocumentStorage.Active = .Item("Active") 
                        ' A null LastUpdated is skipped, so the property keeps whatever default
                        ' the new object has.
                        If Not IsDBNull(.Item("LastUpdated")) Then typDocumentStorage.LastUpdated = .Item("LastUpdated") 
                        typDocumentStorage.UserID = .Item("UserID") 
                    End With


                ' On a connector error the exception is taken from the connector rather than
                ' thrown, and the blank object is still returned.
                Case DBConnector.TrueFalseErrorType.ERROR_TYPE
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         typConnection.dbcConnector.GetErrorException, _
                                                         MsgBoxStyle.Critical)
            End Select

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        ' Callers cannot tell "not found" from "failed" by the return value alone; both give an
        ' object that was never filled from a row.
        Return typDocumentStorage
    End Function
#End Region

#Region "Update Function"
    ''' <summary>
    ''' Writes the changed values and an audit entry, then uploads the file if its content changed.
    ''' typDocumentStorage_Original is used only to build the before/after audit text, and the WHERE
    ''' clause uses typDocumentStorage.ID.
    ''' </summary>
    Public Shared Function UpdateDocumentStorage(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                            ByVal typDocumentStorage_Original As SystemPublicInterface.cls_DocumentStorage, _
                                            ByVal typConnection As clsConnectionVars) As Boolean
        Dim bolRet As Boolean = False

        Try
            Dim sSQL As String
            Dim sReferenceCode As String = ""
            Dim sDescription As String = ""

            ' Passing the original selects the before/after audit message. If building the
            ' description fails, nothing is written and False is returned.
            If SetAuditReference_Description(typDocumentStorage, sReferenceCode, sDescription, typConnection, typDocumentStorage_Original) = True Then
                sSQL = GetSQL_Update_DocumentStorage(typDocumentStorage, typConnection)
                ' The UPDATE and the audit insert are joined into one SQL batch and sent in a
                ' single ExecTransaction call, so the row change and its audit entry go to the
                ' database together.
                sSQL &= clsAuditLog.GetSQLAuditLog(EnumAuditLog_SourceName.DocumentStorage, EnumAuditLog_Action.UPDATE, sReferenceCode, sDescription, typConnection) & vbNewLine & vbNewLine
                bolRet = typConnection.dbcConnector.ExecTransaction(sSQL)
                If bolRet = False Then
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         typConnection.dbcConnector.GetErrorException, _
                                                         MsgBoxStyle.Critical)
                    Return False
                End If
                ' The file is uploaded only when _FileContent_Changed is set. Otherwise bolRet
                ' keeps the True from ExecTransaction and the check below passes.
                If typDocumentStorage._FileContent_Changed = True Then
                    bolRet = typConnection.chlHandler.ServerInterface.SaveDocumentStorage(typDocumentStorage, sysInfo.DatabaseCode)
                End If

                ' When this branch runs, the database row has already been changed. A failed
                ' upload returns False, but the row and audit entry stay as written.
                If bolRet = False Then
                    ' The server's own error text is preferred. The multilingual message is used
                    ' only when the server gives an empty or all-blank message.
                    Dim sMessage As String = typConnection.chlHandler.ServerInterface.GetErrorMessage().Trim
                    If sMessage = "" Then sMessage = typConnection.chlHandler.GetMLMessage("DocumentStorage_7") ' ### Unable to save the file on Server.
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         sMessage, _
                                                         MsgBoxStyle.Critical)
                    Return False
                End If

            End If

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return bolRet
    End Function
#End Region

#Region "Delete Function"
    ''' <summary>
    ''' Deletes the row and writes an audit entry in one batch, then asks the server to remove the
    ''' stored file for that ID.
    ''' </summary>
    Public Shared Function DeleteDocumentStorage(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                            ByVal typConnection As clsConnectionVars) As Boolean
        Dim bolRet As Boolean = False

        Try
            Dim sSQL As String
            Dim sReferenceCode As String = ""
            Dim sDescription As String = ""

            ' No original is passed, so the audit description lists the current values of the
            ' record being deleted.
            If SetAuditReference_Description(typDocumentStorage, sReferenceCode, sDescription, typConnection) = True Then
                sSQL = GetSQL_Delete_DocumentStorage(typDocumentStorage, typConnection)
                sSQL &= clsAuditLog.GetSQLAuditLog(EnumAuditLog_SourceName.DocumentStorage, EnumAuditLog_Action.DELETE, sReferenceCode, sDescription, typConnection) & vbNewLine & vbNewLine
                bolRet = typConnection.dbcConnector.ExecTransaction(sSQL)
                If bolRet = False Then
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         typConnection.dbcConnector.GetErrorException, _
                                                         MsgBoxStyle.Critical)
                    Return False
                End If

                ' The server removal is keyed by the record ID, the current handler user and
                ' sysInfo.DatabaseCode. It runs only after the row delete has succeeded.
                bolRet = typConnection.chlHandler.ServerInterface.RemoveDocumentStorage(typDocumentStorage.ID, typConnection.chlHandler.UserID, sysInfo.DatabaseCode)

                If bolRet = False Then
                    Dim sMessage As String = typConnection.chlHandler.ServerInterface.GetErrorMessage().Trim
                    If sMessage = "" Then sMessage = typConnection.chlHandler.GetMLMessage("DocumentStorage_8") ' ### Unable to remove the file form the Server.
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                         sMessage, _
                                                         MsgBoxStyle.Critical)
                    Return False
                End If
                If bolRet = False Then typConnection.chlHandler.Msg_Handler(typConnection.chlHandler.ServerInterface.GetErrorMessage(), MsgBoxStyle.Critical)
            End If

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return bolRet
    End Function
#End Region

    ''' <summary>
    ''' Fills the two ByRef outputs used by the audit log: the record ID as reference code and a
    ''' multilingual description. It returns True only if both were built without an exception.
    ''' </summary>
    Private Shared Function SetAuditReference_Description(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                    ByRef sReferenceCode As String, _
                                    ByRef sDescription As String, _
                                    ByVal typConnection As clsConnectionVars, _
                                    Optional ByVal typDocumentStorage_Original As SystemPublicInterface.cls_DocumentStorage = Nothing) As Boolean
        Dim bolRet As Boolean = False

        Try
            ' The Long ID is stored as text. On insert the ID is not yet assigned when this runs,
            ' so InsertDocumentStorage overwrites this value once the database has issued the ID.
            sReferenceCode = typDocumentStorage.ID
            If typDocumentStorage_Original Is Nothing Then
                ' With no original, message DocumentStorage_3 receives eight current values in
                ' this fixed order. The order must match the placeholders of that message.
                sDescription = typConnection.chlHandler.GetMLMessage("DocumentStorage_3", New String() {typDocumentStorage.Description, _
                                                                                                        typDocumentStorage.ReferenceTypeID, _
                                                                                                        typDocumentStorage.ReferenceID, _
                                                                                                        typDocumentStorage.CategoryID, _
                                                                                                        typDocumentStorage.Filename, _
                                                                                                        typDocumentStorage.Filename_System, _
                                                                                                        typDocumentStorage.VersionNo, _
                                                                                                        typDocumentStorage.Notes})

            Else
                ' With an original, message DocumentStorage_4 receives sixteen arguments as
                ' old/new pairs for each of the eight fields, old first.
                sDescription = typConnection.chlHandler.GetMLMessage("DocumentStorage_4", New String() {typDocumentStorage_Original.Description, typDocumentStorage.Description, _
                                                                                                        typDocumentStorage_Original.ReferenceTypeID, typDocumentStorage.ReferenceTypeID, _
                                                                                                        typDocumentStorage_Original.ReferenceID, typDocumentStorage.ReferenceID, _
                                                                                                        typDocumentStorage_Original.CategoryID, typDocumentStorage.CategoryID, _
                                                                                                        typDocumentStorage_Original.Filename, typDocumentStorage.Filename, _
                                                                                                        typDocumentStorage_Original.Filename_System, typDocumentStorage.Filename_System, _
                                                                                                        typDocumentStorage_Original.VersionNo, typDocumentStorage.VersionNo, _
                                                                                                        typDocumentStorage_Original.Notes, typDocumentStorage.Notes})

            End If

            ' The description goes through the same Str2SQL conversion used for the text columns
            ' in the generated SQL. The audit SQL can then embed it as a value.
            sDescription = typConnection.dbcConnector.Str2SQL(sDescription)
            bolRet = True

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                 ex, _
                                                 MsgBoxStyle.Critical)
        End Try

        Return bolRet
    End Function
    ''' <summary>
    ''' Downloads a stored document by ID from the server and writes it to the given local path. It
    ''' returns True only if clsFile.SaveToLocalDisk reports success.
    ''' </summary>
    Public Shared Function SaveFileToLocalDisk(ByVal lDocStorageID As Long, ByVal sFilePathAndName As String, ByVal typConnection As clsConnectionVars) As Boolean
        Dim bolRet As Boolean = False
        Try
            Dim typFileStructure As SystemPublicInterface.cls_FileStructure = typConnection.chlHandler.ServerInterface.GetDocumentStorage(lDocStorageID, typConnection.chlHandler.UserID, sysInfo.DatabaseCode)
            With typFileStructure
                ' An empty Filename in the returned structure is treated as a failed fetch. The
                ' server's error message is shown, and Exit Try skips the save, leaving bolRet
                ' False.
                If .Filename = "" Then
                    typConnection.chlHandler.Msg_Handler(typConnection.chlHandler.ServerInterface.GetErrorMessage(), MsgBoxStyle.Critical)
                    Exit Try
                End If

                bolRet = clsFile.SaveToLocalDisk(typFileStructure, sFilePathAndName, typConnection)

            End With
        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return bolRet
    End Function
#Region "Insert Function"
    ''' <summary>
    ''' Inserts the row, reads back the new identity into typDocumentStorage.ID, writes the audit
    ''' entry with that ID, and finally uploads the file if its content changed. The caller's object
    ''' is changed, because its ID is set here.
    ''' </summary>
    Public Shared Function InsertDocumentStorage(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                            ByVal typConnection As clsConnectionVars) As Boolean
        Dim bolRet As Boolean = False

        Try
            Dim sSQL As String
            Dim sReferenceCode As String = ""
            Dim sDescription As String = ""

            If SetAuditReference_Description(typDocumentStorage, sReferenceCode, sDescription, typConnection) = True Then
                sSQL = GetSQL_Insert_DocumentStorage(typDocumentStorage, typConnection)
                ' The INSERT runs on its own, without the audit SQL, because the audit entry needs
                ' the ID that only exists after this statement.
                bolRet = typConnection.dbcConnector.ExecTransaction(sSQL)
                If bolRet = False Then
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name & " [1]", _
                                                         typConnection.dbcConnector.GetErrorException.Message, _
                                                         MsgBoxStyle.Critical)
                    Return False
                End If

                ' Identity returns the ID the connector reports for the insert just made. The
                ' upload and audit below depend on the ID being set on the object here.
                If bolRet = True Then typDocumentStorage.ID = typConnection.dbcConnector.Identity()
                If bolRet = True Then
                    ' An ID of zero or less is treated as failure, so no audit entry or upload
                    ' follows and the error branch below is taken.
                    bolRet = (typDocumentStorage.ID > 0)
                End If

                ' This replaces the reference code built before the insert, when the ID was still
                ' unassigned, so the audit entry points at the new row.
                sReferenceCode = typDocumentStorage.ID

                ' The audit description was built before the insert from the field values, so it
                ' does not contain the new ID. Only the reference code carries it.
                If bolRet = True Then sSQL = clsAuditLog.GetSQLAuditLog(EnumAuditLog_SourceName.DocumentStorage, EnumAuditLog_Action.INSERT, sReferenceCode, sDescription, typConnection)

                ' This is a second, separate ExecTransaction. If it fails, the inserted row
                ' remains and False is returned.
                If bolRet = True Then bolRet = typConnection.dbcConnector.ExecTransaction(sSQL)
                If bolRet = False Then
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name & " [2]", _
                                                         typConnection.dbcConnector.GetErrorException.Message, _
                                                         MsgBoxStyle.Critical)
                    Return False
                End If

                If bolRet = True Then
                    ' The upload passes the object with its new ID, so the server file is tied to
                    ' the row just created. Without a content change, bolRet stays True from the
                    ' audit step.
                    If typDocumentStorage._FileContent_Changed = True Then
                        bolRet = typConnection.chlHandler.ServerInterface.SaveDocumentStorage(typDocumentStorage, sysInfo.DatabaseCode)
                        ' A failed upload is reported and False is returned through bolRet. The
                        ' row and audit entry are already in the database at this point.
                        If bolRet = False Then
                            Dim sMessage As String = typConnection.chlHandler.ServerInterface.GetErrorMessage().Trim
                            If sMessage = "" Then sMessage = typConnection.chlHandler.GetMLMessage("DocumentStorage_9") ' ### Unable to save the file on Server.
                            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                 sMessage, _
                                                                 MsgBoxStyle.Critical)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return bolRet
    End Function
#End Region

#Region "Is Exist properties"
    ''' <summary>
    ''' Returns True only when a row with the given ID exists. A nonzero lExceptID adds an extra
    ''' exclusion on the same column.
    ''' </summary>
    Public Shared Function IsExist_DocumentStorage(ByVal lDocumentStorageID As Long, _
                                            ByVal typConnection As clsConnectionVars, _
                                            Optional ByVal lExceptID As Long = 0) As Boolean
        Dim bolRet As Boolean = False

        Try
            Dim sSQL As String
            sSQL = "SELECT TOP 1 ID FROM DocumentStorage WHERE ID = " & lDocumentStorageID
            ' For example, ID 5 with lExceptID 5 gives "WHERE ID = 5 AND ID <> 5", which matches
            ' nothing and returns False. Any other nonzero lExceptID leaves the result the same as
            ' without it.
            If lExceptID <> 0 Then
                sSQL &= " AND ID <> " & lExceptID
            End If

            Dim dtsDataset As DataSet
            Dim typDB As DBConnector.iDatabaseInterface

            typDB = typConnection.dbcConnector

            dtsDataset = typDB.GetDataSet(sSQL)
            ' Only FALSE_TYPE, meaning at least one row, sets True. An empty result leaves False,
            ' and a connector error is reported and also returns False.
            Select Case typDB.DatasetIsEmpty(dtsDataset)
                Case DBConnector.TrueFalseErrorType.FALSE_TYPE
                    bolRet = True
                Case DBConnector.TrueFalseErrorType.ERROR_TYPE
                    typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                     typDB.GetErrorException(), _
                                                     MsgBoxStyle.Critical)
            End Select

            typDB = Nothing

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return bolRet
    End Function
#End Region

#Region "SQL properties"
    ''' <summary>
    ''' Builds the INSERT text from the object's properties. Text fields go through Str2SQL; numeric
    ''' and flag fields are appended by plain string concatenation.
    ''' </summary>
    Public Shared Function GetSQL_Insert_DocumentStorage(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                                ByVal typConnection As clsConnectionVars) As String
        Dim sSQL As String = ""

        Try
            With typDocumentStorage
                ' ID is not in the column list, so the database assigns it; InsertDocumentStorage
                ' reads it back afterwards through Identity.
                sSQL = " INSERT INTO [DocumentStorage] "
                sSQL &= " ( "
                sSQL &= "  [Description] "
                sSQL &= ", [Filename] "
                sSQL &= ", [Filename_System] "
                sSQL &= ", [Notes] "
                sSQL &= ", [CategoryID] "
                sSQL &= ", [ReferenceTypeID] "
                sSQL &= ", [ReferenceID] "
                sSQL &= ", [VersionNo] "
                sSQL &= ", [Active] "
                sSQL &= ", [LastUpdated] "
                sSQL &= ", [UserID] "
                sSQL &= " ) "
                sSQL &= " VALUES "
                sSQL &= " ( "
                sSQL &= "  " & typConnection.dbcConnector.Str2SQL(.Description)
                sSQL &= ", " & typConnection.dbcConnector.Str2SQL(.Filename)
                sSQL &= ", " & typConnection.dbcConnector.Str2SQL(.Filename_System)
                sSQL &= ", " & typConnection.dbcConnector.Str2SQL(.Notes)
                sSQL &= ", " & .CategoryID
                sSQL &= ", " & .ReferenceTypeID
                sSQL &= ", " & .ReferenceID
                sSQL &= ", " & typConnection.dbcConnector.Str2SQL(.VersionNo)
                sSQL &= ", " & .Active
                ' LastUpdated is set from the database server's clock by getdate(), not from the
                ' object's LastUpdated value.
                sSQL &= ", getdate() "
                sSQL &= ", " & .UserID
                sSQL &= " ) "

            End With
        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every column, changed or not, for the row whose ID matches
    ''' the object. LastUpdated is again set by getdate().
    ''' </summary>
    Public Shared Function GetSQL_Update_DocumentStorage(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                                ByVal typConnection As clsConnectionVars) As String
        Dim sSQL As String = ""

        Try
            With typDocumentStorage
                sSQL = " UPDATE [DocumentStorage] "
                sSQL &= " SET "
                sSQL &= "  [Description] = " & typConnection.dbcConnector.Str2SQL(.Description)
                sSQL &= ", [Filename] = " & typConnection.dbcConnector.Str2SQL(.Filename)
                sSQL &= ", [Filename_System] = " & typConnection.dbcConnector.Str2SQL(.Filename_System)
                sSQL &= ", [Notes] = " & typConnection.dbcConnector.Str2SQL(.Notes)
                sSQL &= ", [CategoryID] = " & .CategoryID
                sSQL &= ", [ReferenceTypeID] = " & .ReferenceTypeID
                sSQL &= ", [ReferenceID] = " & .ReferenceID
                sSQL &= ", [VersionNo] = " & typConnection.dbcConnector.Str2SQL(.VersionNo)
                sSQL &= ", [Active] = " & .Active
                sSQL &= ", [LastUpdated] = getdate() "
                sSQL &= ", [UserID] = " & .UserID
                ' The WHERE uses only the ID, so an object whose ID is unset updates no row that
                ' has a positive ID.
                sSQL &= " WHERE "
                sSQL &= " [ID] "
                sSQL &= " = "
                sSQL &= .ID

            End With
        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Builds a DELETE by ID only. The file on the server is removed separately by
    ''' DeleteDocumentStorage.
    ''' </summary>
    Public Shared Function GetSQL_Delete_DocumentStorage(ByVal typDocumentStorage As SystemPublicInterface.cls_DocumentStorage, _
                                                ByVal typConnection As clsConnectionVars) As String
        Dim sSQL As String = ""

        Try
            sSQL = " DELETE [DocumentStorage] "
            sSQL &= " WHERE "
            sSQL &= " [ID] = " & typDocumentStorage.ID

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return sSQL
    End Function
    ''' <summary>
    ''' Builds the SELECT for every column read by Populate_DocumentStorage. Callers supply any
    ''' filter in sCondition; with the default empty value all rows are selected.
    ''' </summary>
    Public Shared Function GetSQL_DocumentStorage(ByVal typConnection As clsConnectionVars, _
                                               Optional ByVal sCondition As String = "") As String

        Dim sSQL As String = ""

        Try

            sSQL = " SELECT "
            sSQL &= "  [ID] "
            sSQL &= ", [Description] "
            sSQL &= ", [Filename] "
            sSQL &= ", [Filename_System] "
            sSQL &= ", [Notes] "
            sSQL &= ", [CategoryID] "
            sSQL &= ", [ReferenceTypeID] "
            sSQL &= ", [ReferenceID] "
            sSQL &= ", [VersionNo] "
            sSQL &= ", [Active] "
            sSQL &= ", [LastUpdated] "
            sSQL &= ", [UserID] "
            sSQL &= " FROM [DocumentStorage] "
            ' sCondition is appended as-is, so it must start with a space and its own keyword, for
            ' example " WHERE [ID] = 12".
            sSQL &= sCondition

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Looks up one record by numeric ID by building a WHERE clause and handing it to the string
    ''' overload below.
    ''' </summary>
    Public Shared Function GetDocumentStorage(ByVal lDocumentStorageID As Long, _
                                        ByVal typConnection As clsConnectionVars) As SystemPublicInterface.cls_DocumentStorage
        Dim typDocumentStorage As New SystemPublicInterface.cls_DocumentStorage

        Try
            ' Because lDocumentStorageID is Long and the clause is a String, this call resolves to
            ' the String overload rather than calling itself.
            typDocumentStorage = GetDocumentStorage(" WHERE [ID] = " & lDocumentStorageID, typConnection)
        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return typDocumentStorage
    End Function
    ''' <summary>
    ''' Runs GetSQL_DocumentStorage with the caller's clause and maps only the first returned row.
    ''' If nothing matches, the result is a blank object.
    ''' </summary>
    Public Shared Function GetDocumentStorage(ByVal sSearchClause As String, _
                                        ByVal typConnection As clsConnectionVars) As SystemPublicInterface.cls_DocumentStorage
        Dim typDocumentStorage As New SystemPublicInterface.cls_DocumentStorage

        Try
            Dim sSQL As String
            Dim dtsDataset As DataSet


            sSQL = GetSQL_DocumentStorage(typConnection, sSearchClause)


            dtsDataset = typConnection.dbcConnector.GetDataSet(sSQL)
            ' No row index is passed, so row 0 is used. Any further matching rows are ignored.
            typDocumentStorage = Populate_DocumentStorage(dtsDataset, typConnection)

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return typDocumentStorage
    End Function

    ''' <summary>
    ''' Returns the ID of the first document linked to lRefID whose reference type and category
    ''' codes, looked up in the Param table, equal the given codes. It returns 0 when none match or
    ''' on error.
    ''' </summary>
    Public Shared Function GetDocumentStorageID(ByVal typConnection As clsConnectionVars, _
                                                ByVal lRefID As Long, _
                                                Optional ByVal sReferenceType As String = "CUSTOMER_ORDER", _
                                                Optional sDocumentCategory As String = "CO_TPI") As Long
        Dim lDocID As Long = 0
        Try
            Dim dtsData As DataSet
            Dim sSQL As String = "SELECT DOC.ID From DocumentStorage DOC "
            ' Param is joined twice under different aliases: once for the reference type and once
            ' for the category, each filtered by its own Param group name.
            sSQL &= " LEFT Join Param RTYP on RTYP.Param = 'DOC_STORAGE_REF_TYPE' AND RTYP.ID = DOC.ReferenceTypeID"
            sSQL &= " LEFT Join Param DTYP on DTYP.Param = 'DOCUMENT_STORAGE_CATEGORY' AND DTYP.ID = DOC.CategoryID"
            sSQL &= " WHERE DOC.ReferenceID = " & lRefID
            ' Single quotes in the codes are doubled so they stay inside the SQL string literal.
            ' Because the WHERE tests RTYP.Code and DTYP.Code, rows with no matching Param entry
            ' are dropped despite the LEFT joins.
            sSQL &= " AND RTYP.Code = '" & Replace(sReferenceType, "'", "''") & "'"
            sSQL &= " AND DTYP.Code = '" & Replace(sDocumentCategory, "'", "''") & "'"

            dtsData = typConnection.dbcConnector.GetDataSet(sSQL)
            ' Only the FALSE_TYPE outcome, meaning rows exist, reads a value. The first column of
            ' the first row is the ID, since it is the only selected column.
            If typConnection.dbcConnector.DatasetIsEmpty(dtsData) = DBConnector.TrueFalseErrorType.FALSE_TYPE Then
                lDocID = dtsData.Tables(0).Rows(0).Item(0)
            End If

        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name, _
                                          ex, _
                                          MsgBoxStyle.Critical)
        End Try

        Return lDocID
    End Function

    ''' <summary>
    ''' Returns every document row for one reference ID and reference type ID, each mapped through
    ''' Populate_DocumentStorage. The list is empty when none match or the query fails.
    ''' </summary>
    Public Shared Function GetDocumentStorageByDocIdAndType(ByVal lReferenceID As Long, ByVal sReferenceTypeId As String, ByVal typConnection As clsConnectionVars) As List(Of SystemPublicInterface.cls_DocumentStorage)
        Dim lstDocuments As New List(Of SystemPublicInterface.cls_DocumentStorage)
        Try
            Dim dsData As DataSet = Nothing
            ' The type ID arrives as text and is converted with Val then CLng. For example, "7"
            ' gives 7, "12x" gives 12 from the leading digits, and non-numeric text gives 0.
            Dim sSearchClause As String = String.Format(" WHERE ReferenceID={0} AND ReferenceTypeId={1}", lReferenceID, CLng(Val(sReferenceTypeId)))
            Dim sSQL As String = String.Empty

            sSQL = GetSQL_DocumentStorage(typConnection, sSearchClause)
            dsData = typConnection.dbcConnector.GetDataSet(sSQL)

            ' Only a connector error is reported. An empty result falls to the loop below, which
            ' then adds nothing.
            If typConnection.dbcConnector.DatasetIsEmpty(dsData) = DBConnector.TrueFalseErrorType.ERROR_TYPE Then
                typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name,
                                            typConnection.dbcConnector.GetErrorException(),
                                            MsgBoxStyle.Critical)

            Else
                ' Each index is passed as lRow, so every row becomes its own object in the list,
                ' in the order the query returned them.
                For iRowCount As Integer = 0 To dsData.Tables(0).Rows.Count - 1
                    lstDocuments.Add(Populate_DocumentStorage(dsData, typConnection, iRowCount))
                Next
            End If


        Catch ex As Exception
            typConnection.chlHandler.Err_Handler(Reflection.MethodBase.GetCurrentMethod().Name,
                                            ex,
                                            MsgBoxStyle.Critical)
        End Try
        Return lstDocuments
    End Function

#End Region


End Class
