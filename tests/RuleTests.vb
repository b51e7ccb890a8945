Imports System.Text
Imports SystemPublicInterface

''' <summary>The rules and error paths that the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Both cases give a reference below one: None as the type, or 0 as the record ID.
    ''' </summary>
    <Theory>
    <InlineData(eDocumentStorageReferenceType.None, 1, "The documents cannot be saved: no reference type is given.")>
    <InlineData(eDocumentStorageReferenceType.Customer_Order, 0, "The documents cannot be saved: no record is given to attach them to.")>
    Public Sub SaveRefusesAReferenceBelowOne(ByVal eType As eDocumentStorageReferenceType, ByVal lReferenceID As Long, ByVal sMessage As String)
        Using h As New Host
            h.Open(eType, lReferenceID)
            If eType = eDocumentStorageReferenceType.None Then
                ' Only for None does Open itself report a missing parameter, and that is the only
                ' message so far.
                Assert.Equal("The reference type None is not set up as a DOC_STORAGE_REF_TYPE parameter.", h.Handler.Messages.Single)
            End If
            ' Adding a document is still allowed; the refusal comes at Save.
            h.Click("mnuDocumentStorage_New", Sub(frm) Host.Fill(frm, "Orphan", "CO_TPI", "1", h.NewFile("o.txt", "o")))
            Assert.False(h.Storage.Save(h.Connection))
            ' Save returns False with the reason as the last message, and no row is written.
            Assert.Equal(sMessage, h.Handler.Messages.Last)
            Assert.Equal(0, h.Rows("SELECT * FROM DocumentStorage").Count)
        End Using
    End Sub

    <Fact>
    Public Sub AFailingWriteInSaveRollsBackTheEarlierOnes()
        Using h As New Host
            Dim typDoc As cls_DocumentStorage = h.Seed("Before")
            h.Open()
            ' An edit of the seeded document and a new document are both pending. The server is
            ' broken only after both dialogs, so the failure comes during Save.
            h.Click("mnuDocumentStorage_Edit", Sub(frm) Host.Fill(frm, "After", "CO_TPI", "1"))
            h.Click("mnuDocumentStorage_New", Sub(frm) Host.Fill(frm, "New", "CO_TPI", "1", h.NewFile("n.txt", "n")))
            h.BreakServer()
            ' The form's own connection, then another one on the same database that the caller passes.
            For Each typConnection As DBStructure.clsConnectionVars In {h.Connection, DBStructure.clsCommonFunctions.InitialiseConnectionVar(h.Handler,
                    New DBConnector.clsSQLiteDatabase(h.DatabaseFile), h.Handler.MultiLingualObject, New ManageParameters.clsManageParameters)}
                ' On each connection Save fails at the file server, and the last message ends with
                ' the server's own error text.
                Assert.False(h.Storage.Save(typConnection))
                Assert.EndsWith(h.Handler.ServerInterface.GetErrorMessage, h.Handler.Messages.Last)
                With typConnection.dbcConnector
                    ' The description is still Before and AuditLog holds only Seed's row, so no
                    ' change from the failed Save remains in the database.
                    Assert.Equal("Before", .GetDataSet("SELECT Description FROM DocumentStorage").Tables(0).Rows.Cast(Of DataRow).Single()(0))
                    Assert.Equal(1, .GetDataSet("SELECT * FROM AuditLog").Tables(0).Rows.Count)
                End With
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TheDialogStartsActiveAndRefusesAMissingFile()
        Using h As New Host
            h.Open()
            h.Click("mnuDocumentStorage_New", Sub(frm)
                                                  ' A new document starts out active.
                                                  Assert.True(DirectCast(frm.Controls("chkActive"), CheckBox).Checked)
                                                  Host.Fill(frm, "Missing", "CO_TPI", "1", "/no/such/file.txt")
                                                  ' A path that does not exist is refused with this
                                                  ' message and the dialog stays open, so Exit has to
                                                  ' close it.
                                                  Assert.Equal("The file /no/such/file.txt does not exist.", h.Handler.Messages.Last)
                                                  Assert.True(frm.Visible)
                                                  Host.Press(frm, "btnExit")
                                              End Sub)
            ' Nothing was added to the listing.
            Assert.Equal(0, h.Listing.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AFileServerFailureFailsEachWrite()
        Using h As New Host
            Dim typDoc As cls_DocumentStorage = h.Seed("Doc")
            ' typNew differs from typDoc only in its new file content, so each write below needs
            ' the file server.
            Dim typNew As cls_DocumentStorage = typDoc.Clone
            typNew._FileContent = Encoding.UTF8.GetBytes("changed")
            h.BreakServer()
            ' Insert gets a fresh clone each time, so the ID it sets on its argument leaves typNew
            ' unchanged for the update.
            For Each fncWrite As Func(Of Boolean) In {Function() clsDocumentStorage.InsertDocumentStorage(typNew.Clone, h.Connection),
                                                      Function() clsDocumentStorage.UpdateDocumentStorage(typNew, typDoc, h.Connection),
                                                      Function() clsDocumentStorage.DeleteDocumentStorage(typDoc, h.Connection)}
                Assert.False(fncWrite())
                ' Each write returns False, the server interface holds a non-empty error text, and
                ' the handler's last message ends with that text.
                Assert.NotEqual("", h.Handler.ServerInterface.GetErrorMessage)
                Assert.EndsWith(h.Handler.ServerInterface.GetErrorMessage, h.Handler.Messages.Last)
            Next
        End Using
    End Sub

End Class
