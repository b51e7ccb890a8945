Imports System.Text
Imports DBConnector
Imports SystemPublicInterface

''' <summary>One test a job, through frmDocumentStorage in a host window, or clsDocumentStorage as other code calls it.</summary>
Public Class JobTests

    <Fact>
    Public Sub ListsTheDocumentsOfOneRecordAndRefreshes()
        ' Two documents go to record 1 and one to record 2. The default Open shows record 1 only,
        ' so the listing has 2 rows.
        Using h As New Host
            h.Seed("Drawing A")
            h.Seed("Drawing B")
            h.Seed("Other record", 2)
            h.Open()
            Assert.Equal(2, h.Listing.Rows.Count)
            ' Row 0 is the first document seeded. Its category 101 is shown by code and
            ' description, user 1 by the handler's name Administrator, and Active 1 as Yes.
            With h.Listing.Rows(0)
                Assert.Equal("Drawing A", .Item("Description"))
                Assert.Equal("CO_TPI", .Item("CategoryCode"))
                Assert.Equal("Third Party Inspection", .Item("CategoryDesc"))
                Assert.Equal("Administrator", .Item("Username"))
                Assert.Equal("Yes", .Item("ActiveDesc"))
            End With
            ' Drawing C goes straight to the database after Open, so the listing shows it only
            ' once Refresh reloads, giving 3 rows.
            h.Seed("Drawing C")
            h.Click("mnuDocumentStorage_Refresh")
            Assert.Equal(3, h.Listing.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AttachesANewFileAndSaves()
        Using h As New Host
            h.Open()
            Dim sFile As String = h.NewFile("spec.txt", "new content")
            ' Fill presses Save on the dialog, which adds the document to the listing. The
            ' database is written only by the form's Save further down.
            h.Click("mnuDocumentStorage_New", Sub(frm) Host.Fill(frm, "Spec", "CO_TPI", "2", sFile))
            h.Click("mnuDocumentStorage_New", Sub(frm) Host.Fill(frm, "Second", "CO_TPI", "1", h.NewFile("second.txt", "second")))
            ' As a click on the second row does.
            h.Storage.grdListing.CurrentRowIndex = 1
            ' View opens the dialog for the grid's current row, here the second document, and Exit
            ' closes it unchanged.
            h.Click("mnuDocumentStorage_View", Sub(frm)
                                                   Assert.Equal("Second", frm.Controls("txtDescription").Text)
                                                   Host.Press(frm, "btnExit")
                                               End Sub)
            ' Before any save, the new row already carries the category description, user name and
            ' active text derived from what the dialog held.
            With h.Listing.Rows(0)
                Assert.Equal("Spec", .Item("Description"))
                Assert.Equal("Third Party Inspection", .Item("CategoryDesc"))
                Assert.Equal("Administrator", .Item("Username"))
                Assert.Equal("Yes", .Item("ActiveDesc"))
            End With
            ' Both new documents are written by this one call to Save.
            Assert.True(h.Storage.Save(h.Connection))

            ' IDs follow the order in which documents were added, so Spec comes first.
            Assert.Equal({"Spec", "Second"}, h.Rows("SELECT Description FROM DocumentStorage ORDER BY ID").Cast(Of DataRow).Select(Function(r) r(0)))
            With h.Rows("SELECT * FROM DocumentStorage ORDER BY ID")(0)
                ' Filename keeps only the chosen file's name, while Filename_System keeps the full
                ' path. CategoryID 101 comes from code CO_TPI, ReferenceTypeID 18 and ReferenceID
                ' 1 from the defaults of Open, and UserID 1 from the handler. Integer columns come
                ' back as Long, and VersionNo stays a string.
                Assert.Equal(New Object() {"Spec", "spec.txt", sFile, 101L, 18L, 1L, "2", 1L, 1L},
                             { .Item("Description"), .Item("Filename"), .Item("Filename_System"), .Item("CategoryID"), .Item("ReferenceTypeID"),
                               .Item("ReferenceID"), .Item("VersionNo"), .Item("Active"), .Item("UserID")})
                Assert.Equal("INSERT", h.Audit(.Item("ID"))("Action"))
                ' The server copy holds the content of spec.txt.
                Assert.Equal("new content", h.Stored(.Item("ID")))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub EditsTheInformationAndReplacesTheFile()
        Using h As New Host
            Dim typDoc As cls_DocumentStorage = h.Seed("Old")
            h.Open()
            Dim sFile As String = h.NewFile("v2.txt", "second version")
            ' Edit opens the dialog for the current row, the only one. Category code DRAWING is
            ' stored as 102, and the new file replaces the old one.
            h.Click("mnuDocumentStorage_Edit", Sub(frm) Host.Fill(frm, "New", "DRAWING", "3", sFile))
            Assert.True(h.Storage.Save(h.Connection))

            With h.Rows("SELECT * FROM DocumentStorage WHERE ID = @p0", typDoc.ID)(0)
                Assert.Equal(New Object() {"New", "v2.txt", 102L, "3"}, { .Item("Description"), .Item("Filename"), .Item("CategoryID"), .Item("VersionNo")})
            End With
            With h.Audit(typDoc.ID)
                Assert.Equal("UPDATE", .Item("Action"))
                ' The audit text lists fields as Name: old -> new, unchanged ones included, as
                ' Reference type 18 -> 18 shows. StartsWith leaves the rest of the text unchecked.
                Assert.StartsWith("Description: Old -> New; Reference type: 18 -> 18; Reference ID: 1 -> 1; Category: 101 -> 102; File: Old.txt -> v2.txt", .Item("Description"))
            End With
            Assert.Equal("second version", h.Stored(typDoc.ID))

            ' After the host's refresh, the next edit is audited against the saved values.
            h.Storage.RefreshData()
            ' No file is given this time, so the file box is left as it was and only the
            ' description changes.
            h.Click("mnuDocumentStorage_Edit", Sub(frm) Host.Fill(frm, "Newer", "DRAWING", "3"))
            Assert.True(h.Storage.Save(h.Connection))
            Assert.StartsWith("Description: New -> Newer; ", h.Audit(typDoc.ID)("Description"))
        End Using
    End Sub

    <Fact>
    Public Sub ViewsTheInformationReadOnlyInViewMode()
        Using h As New Host
            h.Seed("Kept")
            ' View mode disables the three menu items that change data, while View itself stays
            ' usable.
            h.Open(eMode:=ICS_Enums.enumFormOpeningMode.View)
            For Each sMenu As String In {"mnuDocumentStorage_New", "mnuDocumentStorage_Edit", "mnuDocumentStorage_Delete"}
                Assert.False(h.Menu(sMenu).Enabled)
            Next
            ' The dialog shows the document read-only: the Save button is hidden, the description
            ' is read-only and the file button is disabled.
            h.Click("mnuDocumentStorage_View", Sub(frm)
                                                   Assert.Equal("Kept", frm.Controls("txtDescription").Text)
                                                   Assert.Equal("CO_TPI", frm.Controls("txtCategory").Text)
                                                   Assert.False(frm.Controls("btnSave").Visible)
                                                   Assert.True(DirectCast(frm.Controls("txtDescription"), TextBox).ReadOnly)
                                                   Assert.False(frm.Controls("btnFile").Enabled)
                                                   Host.Press(frm, "btnExit")
                                               End Sub)
            ' With nothing changed, Save still succeeds and writes nothing; the one AuditLog row
            ' is Seed's insert.
            Assert.True(h.Storage.Save(h.Connection))
            Assert.Equal(1, h.Rows("SELECT * FROM AuditLog").Count)
        End Using
    End Sub

    <Fact>
    Public Sub ViewsTheContentFromTheTempFolder()
        Using h As New Host
            h.Seed("Content view")
            ' The content is written to the system temp folder under the document's Filename. The
            ' file is deleted first so a leftover from an earlier run cannot make the assertion
            ' pass, and deleted again at the end.
            Dim sTemp As String = Path.Combine(Path.GetTempPath, "Content view.txt")
            File.Delete(sTemp)
            h.Open()
            ' No dialog opens for this item, so no action is passed.
            h.Click("mnuDocumentStorage_ViewFileContent")
            Assert.Equal("Content view", File.ReadAllText(sTemp))
            File.Delete(sTemp)
        End Using
    End Sub

    <Fact>
    Public Sub SavesTheFileToLocalDisk()
        Using h As New Host
            h.Seed("Local")
            h.Open()
            Dim sTarget As String = Path.Combine(h.Folder, "copy.txt")
            ' The modal dialog has a combo box that starts with the document's file name,
            ' Local.txt, and a button labelled Save. Setting the box to a full path and pressing
            ' Save writes the server's copy there.
            h.Click("mnuDocumentStorage_SaveLocal", Sub(frm)
                                                        frm.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "Local.txt").Text = sTarget
                                                        frm.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                                    End Sub)
            Assert.Equal("Local", File.ReadAllText(sTarget))
        End Using
    End Sub

    <Fact>
    Public Sub DeletesAfterAskingAndSaves()
        Using h As New Host
            Dim typDoc As cls_DocumentStorage = h.Seed("Gone")
            h.Open()
            ' Handler.Reply answers the confirmation in place of a user. With No, the question is
            ' recorded but the row stays.
            h.Handler.Reply = MsgBoxResult.No
            h.Click("mnuDocumentStorage_Delete")
            Assert.Equal("Delete the document ""Gone""?", h.Handler.Messages.Last)
            Assert.Equal(1, h.Listing.Rows.Count)
            h.Handler.Reply = MsgBoxResult.Yes
            ' With Yes, the row leaves the listing; the database row goes only at the Save below.
            h.Click("mnuDocumentStorage_Delete")
            Assert.Equal(0, h.Listing.Rows.Count)
            ' A file attached and deleted again before the save is never written.
            h.Click("mnuDocumentStorage_New", Sub(frm) Host.Fill(frm, "Never saved", "CO_TPI", "1", h.NewFile("never.txt", "never")))
            ' Delete acts on the current row, now the unsaved new document, and Reply is still
            ' Yes, so it goes without ever reaching the database.
            h.Click("mnuDocumentStorage_Delete")
            Assert.Equal(0, h.Listing.Rows.Count)
            Assert.True(h.Storage.Save(h.Connection))

            ' Save removed the seeded row, audited it as DELETE and removed its server folder.
            Assert.Equal(0, h.Rows("SELECT * FROM DocumentStorage").Count)
            Assert.Equal("DELETE", h.Audit(typDoc.ID)("Action"))
            Assert.Null(h.Stored(typDoc.ID))
        End Using
    End Sub

    <Fact>
    Public Sub SavesInsideTheCallersTransaction()
        Using h As New Host
            ' A second connection on the same file sees only committed data, which shows what the
            ' caller's transaction has not yet released.
            Dim dbcReader As New clsSQLiteDatabase(h.DatabaseFile)
            h.Open()
            For Each bCommit As Boolean In {True, False}
                ' Reloading on each pass puts the row committed in pass one into the listing as
                ' already saved, so each Save inserts just one new row.
                h.Storage.RefreshData()
                h.Click("mnuDocumentStorage_New", Sub(frm) Host.Fill(frm, "In transaction", "CO_TPI", "1", h.NewFile("t.txt", "t")))
                Assert.True(h.Database.BeginTransaction)
                ' True tells Save that the caller holds the transaction, so it writes inside it
                ' and leaves commit or rollback to the caller.
                Assert.True(h.Storage.Save(h.Connection, True))
                ' Pass one: the reader sees 0 rows before commit and 1 after. Pass two: it sees
                ' the 1 committed row, and still 1 after rollback, so the second insert was undone
                ' along with the caller's transaction.
                Assert.Equal(If(bCommit, 0, 1), dbcReader.GetDataSet("SELECT * FROM DocumentStorage").Tables(0).Rows.Count)
                If bCommit Then h.Database.CommitTransaction() Else h.Database.RollbackTransaction()
                Assert.Equal(1, dbcReader.GetDataSet("SELECT * FROM DocumentStorage").Tables(0).Rows.Count)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ReadsDocumentsDirectly()
        Using h As New Host
            Dim typA As cls_DocumentStorage = h.Seed("A")
            Dim typB As cls_DocumentStorage = h.Seed("B", lCategoryID:=100)
            h.Seed("C", 2)

            ' The lookup by ID fills every column. Notes is empty because Seed set none, and
            ' Active comes back as Integer while the other numbers are Long.
            Dim typRead As cls_DocumentStorage = clsDocumentStorage.GetDocumentStorage(typA.ID, h.Connection)
            Assert.Equal(New Object() {typA.ID, "A", "A.txt", typA.Filename_System, "", 101L, 18L, 1L, "1", 1, 1L},
                         {typRead.ID, typRead.Description, typRead.Filename, typRead.Filename_System, typRead.Notes, typRead.CategoryID,
                          typRead.ReferenceTypeID, typRead.ReferenceID, typRead.VersionNo, typRead.Active, typRead.UserID})
            ' LastUpdated is set by the insert, so only its date is compared.
            Assert.Equal(Date.Today, typRead.LastUpdated.Date)
            ' This overload takes the WHERE clause as text, with the leading space and keyword
            ' included.
            Assert.Equal(typB.ID, clsDocumentStorage.GetDocumentStorage(" WHERE [Description] = 'B'", h.Connection).ID)
            ' An unknown ID gives an empty record with ID 0 rather than Nothing.
            Assert.Equal(0L, clsDocumentStorage.GetDocumentStorage(999, h.Connection).ID)

            Assert.True(clsDocumentStorage.IsExist_DocumentStorage(typA.ID, h.Connection))
            Assert.False(clsDocumentStorage.IsExist_DocumentStorage(999, h.Connection))
            ' The third argument is an ID to leave out, so looking up typA's ID while excluding
            ' that same ID finds no match.
            Assert.False(clsDocumentStorage.IsExist_DocumentStorage(typA.ID, h.Connection, typA.ID))

            Assert.Equal(typA.ID, clsDocumentStorage.GetDocumentStorageID(h.Connection, 1))
            ' Record 1 with the reference type passed as the text 18 gives A and B in insert
            ' order, and not C, which belongs to record 2.
            Assert.Equal({"A", "B"}, clsDocumentStorage.GetDocumentStorageByDocIdAndType(1, "18", h.Connection).Select(Function(d) d.Description))
        End Using
    End Sub

    <Fact>
    Public Sub WritesDocumentsDirectly()
        Using h As New Host
            Dim typA As cls_DocumentStorage = h.Seed("A")
            Dim typB As cls_DocumentStorage = h.Seed("B")
            ' Each insert takes a new ID, larger than the one before, and is audited.
            Assert.True(typA.ID > 0 AndAlso typB.ID > typA.ID)
            Assert.Equal("INSERT", h.Audit(typA.ID)("Action"))
            Assert.Equal("INSERT", h.Audit(typB.ID)("Action"))
            Dim sCopy As String = Path.Combine(h.Folder, "copy.txt")
            ' Copies the server's file for typA to the given path.
            Assert.True(clsDocumentStorage.SaveFileToLocalDisk(typA.ID, sCopy, h.Connection))
            Assert.Equal("A", File.ReadAllText(sCopy))

            ' Clone copies the byte array too, so changing typNew leaves typA holding the old
            ' values that Update compares against for the audit.
            Dim typNew As cls_DocumentStorage = typA.Clone
            typNew.Description = "A2"
            typNew._FileContent = Encoding.UTF8.GetBytes("A2 content")
            ' Update takes the new and the old record, and the new content replaces the server
            ' file.
            Assert.True(clsDocumentStorage.UpdateDocumentStorage(typNew, typA, h.Connection))
            Assert.Equal("A2", h.Rows("SELECT Description FROM DocumentStorage WHERE ID = @p0", typA.ID)(0)(0))
            Assert.StartsWith("Description: A -> A2;", h.Audit(typA.ID)("Description"))
            Assert.Equal("A2 content", h.Stored(typA.ID))

            ' Delete removes the row, audits it and removes the document's server folder.
            Assert.True(clsDocumentStorage.DeleteDocumentStorage(typB, h.Connection))
            Assert.Equal(0, h.Rows("SELECT * FROM DocumentStorage WHERE ID = @p0", typB.ID).Count)
            Assert.Equal("DELETE", h.Audit(typB.ID)("Action"))
            Assert.Null(h.Stored(typB.ID))
            ' With the file gone from the server, SaveFileToLocalDisk returns False and reports
            ' which document has none.
            Assert.False(clsDocumentStorage.SaveFileToLocalDisk(typB.ID, sCopy, h.Connection))
            Assert.Equal("No file is stored on the server for document " & typB.ID & ".", h.Handler.Messages.Last)
        End Using
    End Sub

End Class
