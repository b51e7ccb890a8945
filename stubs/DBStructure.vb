' Stand-in for the maker's DBStructure library: the connection pair, Param lookups, the database
' code, the audit log SQL and local file reading and writing.
Imports DBConnector
Imports ManageParameters
Imports SystemPublicInterface

Namespace DBStructure

    Public Class clsConnectionVars
        Public dbcConnector As iDatabaseInterface
        Public chlHandler As CentralHandlerLibrary.Handler
    End Class

    Public Class clsCommonFunctions
        ''' <summary>
        ''' Pairs the database with the handler. The multi-lingual and parameter objects are the
        ''' handler's own here, so nothing more is kept of them.
        ''' </summary>
        Public Shared Function InitialiseConnectionVar(ByVal chlHandler As CentralHandlerLibrary.Handler, _
                                                       ByVal dbcConnector As iDatabaseInterface, _
                                                       ByVal objMultiLingual As Object, _
                                                       ByVal prmParam As clsManageParameters) As clsConnectionVars
            Return New clsConnectionVars With {.dbcConnector = dbcConnector, .chlHandler = chlHandler}
        End Function
    End Class

    Public Class clsParamVar
        ''' <summary>
        ''' The ID of the Param row of sParam whose eSearchField column equals vValue; 0 when none.
        ''' </summary>
        Public Shared Function GetID(ByVal typConnection As clsConnectionVars, ByVal sParam As String, ByVal vValue As Object, _
                                     ByVal eSearchField As ReturnTypes, ByVal bShowMessage As Boolean) As Long
            Dim sID As String = GetValue(typConnection, sParam, eSearchField, vValue, ReturnTypes.ID, bShowMessage, True)
            Return CLng(Val(sID))
        End Function

        ''' <summary>
        ''' The eReturnField column of the row found as GetID finds it; "" when none. bShowMessage
        ''' reports a missing row, bShowError a failed query.
        ''' </summary>
        Public Shared Function GetValue(ByVal typConnection As clsConnectionVars, ByVal sParam As String, ByVal eSearchField As ReturnTypes, _
                                        ByVal vValue As Object, ByVal eReturnField As ReturnTypes, _
                                        ByVal bShowMessage As Boolean, ByVal bShowError As Boolean) As String
            Dim dbcDatabase As clsSQLiteDatabase = typConnection.dbcConnector
            Dim dtsDataset As DataSet = dbcDatabase.GetDataSet("SELECT [" & eReturnField.ToString & "] FROM Param WHERE Param = @p0 AND [" & _
                                                               eSearchField.ToString & "] = @p1", sParam, vValue)
            Select Case dbcDatabase.DatasetIsEmpty(dtsDataset)
                Case TrueFalseErrorType.FALSE_TYPE
                    Return dtsDataset.Tables(0).Rows(0).Item(0).ToString
                Case TrueFalseErrorType.TRUE_TYPE
                    If bShowMessage Then typConnection.chlHandler.Msg_Handler(sParam & ": no " & eSearchField.ToString & " " & vValue.ToString, MsgBoxStyle.Exclamation)
                Case Else
                    If bShowError Then typConnection.chlHandler.Err_Handler("GetValue", dbcDatabase.GetErrorException, MsgBoxStyle.Critical)
            End Select
            Return ""
        End Function
    End Class

    Public NotInheritable Class sysInfo
        ''' <summary>The code of the database, under which the file server keeps its documents.</summary>
        Public Shared DatabaseCode As String = ""
    End Class

    Public Module Mod_GlobalVariables
        ''' <summary>
        ''' Sets sysInfo from the connection: the database code is the name of its database file.
        ''' </summary>
        Public Sub Initialise(ByVal typConnection As clsConnectionVars)
            Dim dtsDataset As DataSet = typConnection.dbcConnector.GetDataSet("PRAGMA database_list")
            If typConnection.dbcConnector.DatasetIsEmpty(dtsDataset) <> TrueFalseErrorType.FALSE_TYPE Then
                typConnection.chlHandler.Err_Handler("Initialise", typConnection.dbcConnector.GetErrorException, MsgBoxStyle.Critical)
                Exit Sub
            End If
            sysInfo.DatabaseCode = Path.GetFileNameWithoutExtension(dtsDataset.Tables(0).Rows(0).Item("file").ToString)
        End Sub
    End Module

    Public Enum EnumAuditLog_SourceName
        DocumentStorage
    End Enum

    Public Enum EnumAuditLog_Action
        INSERT
        UPDATE
        DELETE
    End Enum

    Public Class clsAuditLog
        ''' <summary>
        ''' The SQL that writes one audit row, to be appended to the caller's batch: it starts with its
        ''' own separator. sDescription is already an SQL literal (the callers pass it through Str2SQL).
        ''' </summary>
        Public Shared Function GetSQLAuditLog(ByVal eSource As EnumAuditLog_SourceName, ByVal eAction As EnumAuditLog_Action, _
                                              ByVal sReferenceCode As String, ByVal sDescription As String, _
                                              ByVal typConnection As clsConnectionVars) As String
            With typConnection.dbcConnector
                Return ";" & vbNewLine & "INSERT INTO AuditLog (SourceName, Action, ReferenceCode, Description, UserID, LoggedAt) VALUES (" & _
                       .Str2SQL(eSource.ToString) & ", " & .Str2SQL(eAction.ToString) & ", " & .Str2SQL(sReferenceCode) & ", " & _
                       sDescription & ", " & typConnection.chlHandler.UserID & ", getdate())"
            End With
        End Function
    End Class

    Public Class clsFile
        Public Shared Function GetLocalFile(ByVal sPath As String, ByVal typConnection As clsConnectionVars) As cls_FileStructure
            Return New cls_FileStructure With {.Filename = Path.GetFileName(sPath), .FileContent = File.ReadAllBytes(sPath)}
        End Function

        Public Shared Function SaveToLocalDisk(ByVal typFileStructure As cls_FileStructure, ByVal sPath As String, ByVal typConnection As clsConnectionVars) As Boolean
            Try
                File.WriteAllBytes(sPath, typFileStructure.FileContent)
                Return True
            Catch ex As Exception
                typConnection.chlHandler.Err_Handler("SaveToLocalDisk", ex, MsgBoxStyle.Critical)
                Return False
            End Try
        End Function
    End Class

End Namespace
