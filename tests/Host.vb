Imports System.Text
Imports CentralHandlerLibrary
Imports DBConnector
Imports DBStructure
Imports SystemPublicInterface

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does what a host program does: a database made from the library's schema, the handler (told not
''' to show boxes), the file server folder and a window holding frmDocumentStorage, in a temporary folder.
''' </summary>
Public Class Host
    Implements IDisposable

    ''' <summary>
    ''' Every file a test makes lives under this random temporary folder: the database, the file
    ''' server folder, seeded files and files made by NewFile. Dispose can therefore remove them all
    ''' with one recursive delete.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
    Public ReadOnly DatabaseFile As String = Path.Combine(Folder, "Test.db")
    Public ReadOnly Database As clsSQLiteDatabase
    Public ReadOnly Handler As Handler
    Public ReadOnly Connection As clsConnectionVars
    Public ReadOnly Window As New Form
    ''' <summary>
    ''' Created with the host but left empty until Open initialises it. Listing, Menu and Click all
    ''' reach into its grid, so they need Open to have run first.
    ''' </summary>
    Public ReadOnly Storage As New frmDocumentStorage

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Database = New clsSQLiteDatabase(DatabaseFile)
        ' The schema script is read from the test assembly's own folder. Asserting the result
        ' stops a test at setup when the script does not run, rather than later on a missing
        ' table.
        Assert.True(Database.ExecTransaction(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DocumentStorage.sql"))))
        ' User ID 1 with the name Administrator is what the listing later shows as Username and
        ' what saved rows carry as UserID. With ShowMessages False, tests read Handler.Messages
        ' and set Handler.Reply where a user would see or answer a box.
        Handler = New Handler(Database, 1, "Administrator", Path.Combine(Folder, "Server")) With {.ShowMessages = False}
        Connection = clsCommonFunctions.InitialiseConnectionVar(Handler, Database, Handler.MultiLingualObject, New ManageParameters.clsManageParameters)
        ' This runs in the constructor, so the global state is set before any Seed or Open uses
        ' the connection.
        Mod_GlobalVariables.Initialise(Connection)
    End Sub

    Public Sub Open(Optional ByVal eType As eDocumentStorageReferenceType = eDocumentStorageReferenceType.Customer_Order, _
                    Optional ByVal lReferenceID As Long = 1, _
                    Optional ByVal eMode As ICS_Enums.enumFormOpeningMode = ICS_Enums.enumFormOpeningMode.Edit)
        ' ReferenceType is set before initialising, and the handler-and-database overload runs
        ' before the record-and-mode one. RuleTests expects the message about reference type None
        ' to exist right after Open, so the type is read during initialisation.
        Storage.ReferenceType = eType
        Storage.Initialise(Handler, Database)
        ' The defaults (Customer_Order, record 1, Edit mode) are the ones under which documents
        ' made by Seed with its own defaults appear in the listing, which JobTests relies on.
        Storage.Initialise(lReferenceID, Handler, eMode)
        Window.Controls.Add(Storage)
        Window.Show()
    End Sub

    ''' <summary>A stored document of record lReferenceID whose file, Description.txt, holds its description.</summary>
    Public Function Seed(ByVal sDescription As String, Optional ByVal lReferenceID As Long = 1, Optional ByVal lCategoryID As Long = 101) As cls_DocumentStorage
        ' Filename_System points at a real file under Folder that holds the description. The same
        ' bytes go in _FileContent with _FileContent_Changed True, so the insert sends them to the
        ' file server and Stored can read them back. Category 101 is the one the listing shows as
        ' CO_TPI.
        Dim typDoc As New cls_DocumentStorage With {.Description = sDescription, .Filename = sDescription & ".txt", .Filename_System = NewFile(sDescription & ".txt", sDescription),
            .CategoryID = lCategoryID, .ReferenceTypeID = 18, .ReferenceID = lReferenceID, .VersionNo = "1", .Active = 1, .UserID = 1,
            ._FileContent = Encoding.UTF8.GetBytes(sDescription), ._FileContent_Changed = True}
        ' The insert gives typDoc its new ID, which callers then use for Stored, Audit and direct
        ' queries.
        Assert.True(clsDocumentStorage.InsertDocumentStorage(typDoc, Connection))
        Return typDoc
    End Function

    Public Function NewFile(ByVal sName As String, ByVal sText As String) As String
        Dim sPath As String = Path.Combine(Folder, sName)
        File.WriteAllText(sPath, sText)
        Return sPath
    End Function

    Public Function Rows(ByVal sSQL As String, ByVal ParamArray aValues() As Object) As DataRowCollection
        ' Values are passed by position; the queries in these tests name them @p0, @p1 and so on.
        Return Database.GetDataSet(sSQL, aValues).Tables(0).Rows
    End Function

    Public Function Audit(ByVal lID As Long) As DataRow
        ' ReferenceCode holds the document ID as text, and ordering by ID descending makes row 0
        ' the latest action on that document. A document with no audit row throws here.
        Return Rows("SELECT * FROM AuditLog WHERE ReferenceCode = @p0 ORDER BY ID DESC", lID.ToString)(0)
    End Function

    ''' <summary>The text of the file that the server holds for document lID, Nothing when none.</summary>
    Public Function Stored(ByVal lID As Long) As String
        ' The server keeps each document's file in its own folder Server\Test\<ID>. Only the first
        ' file there is read, and a document with no folder gives Nothing.
        Dim sFolder As String = Path.Combine(Folder, "Server", "Test", lID.ToString)
        If Not Directory.Exists(sFolder) Then Return Nothing
        Return File.ReadAllText(Directory.GetFiles(sFolder)(0))
    End Function

    ''' <summary>Makes every later call to the file server fail.</summary>
    Public Sub BreakServer()
        Dim sFolder As String = Path.Combine(Folder, "Server", "Test")
        ' Swapping the folder for a plain file of the same name makes every path below it
        ' unusable. Nothing puts the folder back, so the server stays broken for the rest of the
        ' test.
        Directory.Delete(sFolder, True)
        File.WriteAllText(sFolder, "")
    End Sub

    Public Function Listing() As DataTable
        ' Returns the table behind the grid's view, so row indexes follow the table's order rather
        ' than the view's.
        Return DirectCast(Storage.grdListing.DataSource, DataView).Table
    End Function

    Public Function Menu(ByVal sName As String) As ToolStripItem
        Return Storage.grdListing.ContextMenuStrip.Items(sName)
    End Function

    ''' <summary>Clicks a menu item; actDialog runs on the dialog that it opens, once that is shown.</summary>
    Public Sub Click(ByVal sName As String, Optional ByVal actDialog As Action(Of Form) = Nothing)
        Dim exFailure As Exception = Nothing
        Dim evhIdle As EventHandler = Nothing
        ' PerformClick on an item that opens a modal dialog does not return until the dialog
        ' closes, but the dialog's message loop raises Application.Idle. This handler waits for
        ' the first idle moment with a modal form open, removes itself so actDialog runs only
        ' once, then runs it on that form.
        evhIdle = Sub()
                      Dim frmDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                      If frmDialog Is Nothing Then Exit Sub
                      RemoveHandler Application.Idle, evhIdle
                      Try
                          actDialog(frmDialog)
                      Catch ex As Exception
                          ' The failure is kept and the dialog closed, so PerformClick can return;
                          ' the exception is thrown again once the click is over.
                          exFailure = ex
                          frmDialog.Close()
                      End Try
                  End Sub
        If actDialog IsNot Nothing Then AddHandler Application.Idle, evhIdle
        Menu(sName).PerformClick()
        ' This also removes the handler when no dialog ever opened, such as a delete answered
        ' through Handler.Reply, so it cannot fire during a later click.
        RemoveHandler Application.Idle, evhIdle
        If exFailure IsNot Nothing Then Throw exFailure
    End Sub

    ''' <summary>Fills the document dialog as a user does, leaving each box, then presses Save.</summary>
    Public Shared Sub Fill(ByVal frmDialog As Form, ByVal sDescription As String, ByVal sCategory As String, ByVal sVersion As String, Optional ByVal sFile As String = Nothing)
        ' Description and version are set directly. Category and file go through TypeInto, because
        ' the dialog acts on those boxes only when they are left.
        frmDialog.Controls("txtDescription").Text = sDescription
        frmDialog.Controls("txtVersionNo").Text = sVersion
        TypeInto(frmDialog, "txtCategory", sCategory)
        If sFile IsNot Nothing Then TypeInto(frmDialog, "txtFile", sFile)
        Press(frmDialog, "btnSave")
    End Sub

    Public Shared Sub TypeInto(ByVal frmDialog As Form, ByVal sBox As String, ByVal sText As String)
        frmDialog.Controls(sBox).Focus()
        frmDialog.Controls(sBox).Text = sText
        ' Moving the focus to txtNotes makes the box lose focus, so the dialog handles the new
        ' text as if a user had tabbed away.
        frmDialog.Controls("txtNotes").Focus()
    End Sub

    Public Shared Sub Press(ByVal frmDialog As Form, ByVal sButton As String)
        DirectCast(frmDialog.Controls(sButton), Button).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Close()
        Directory.Delete(Folder, True)
    End Sub
End Class
