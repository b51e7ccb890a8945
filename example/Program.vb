Imports CentralHandlerLibrary
Imports DBConnector
Imports DBStructure

''' <summary>
''' The host program's part, and no more: the database (made from the library's schema the first
''' time), the handler with its user and file server folder, a window holding frmDocumentStorage and
''' a Save button. Arguments: [ReferenceType [ReferenceID]], Customer_Order and 1 when none are given.
''' </summary>
Module Program
    Sub Main(ByVal aArgs() As String)
        Dim sFolder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim sDatabaseFile As String = Path.Combine(sFolder, "DocumentStorage.db")
        Dim bNewDatabase As Boolean = Not File.Exists(sDatabaseFile)
        Dim dbcDatabase As New clsSQLiteDatabase(sDatabaseFile)
        If bNewDatabase Then dbcDatabase.ExecTransaction(File.ReadAllText(Path.Combine(sFolder, "DocumentStorage.sql")))

        ' User 1 is the one user of the schema's Users table.
        Dim chlHandler As New Handler(dbcDatabase, 1, "Administrator", Path.Combine(sFolder, "FileServer"))
        Dim typConnection As clsConnectionVars = clsCommonFunctions.InitialiseConnectionVar(chlHandler, dbcDatabase, chlHandler.MultiLingualObject, New ManageParameters.clsManageParameters)

        Dim frmStorage As New frmDocumentStorage With {.Dock = DockStyle.Fill}
        If aArgs.Length > 0 Then frmStorage.ReferenceType = [Enum].Parse(GetType(eDocumentStorageReferenceType), aArgs(0), True) Else frmStorage.ReferenceType = eDocumentStorageReferenceType.Customer_Order
        Dim lReferenceID As Long = If(aArgs.Length > 1, CLng(aArgs(1)), 1)
        frmStorage.Initialise(chlHandler, dbcDatabase)
        frmStorage.Initialise(lReferenceID, chlHandler, ICS_Enums.enumFormOpeningMode.Edit)

        Dim btnSave As New Button With {.Text = "&Save", .Dock = DockStyle.Bottom}
        AddHandler btnSave.Click, Sub()
                                      If frmStorage.Save(typConnection) Then frmStorage.RefreshData()
                                  End Sub

        Dim frmWindow As New Form With {.Text = "Documents of " & frmStorage.ReferenceType.ToString & " " & lReferenceID, .ClientSize = New Size(828, 530)}
        frmWindow.Controls.Add(frmStorage)
        frmWindow.Controls.Add(btnSave)
        Application.Run(frmWindow)
    End Sub
End Module
