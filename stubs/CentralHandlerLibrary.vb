' Stand-in for the maker's CentralHandlerLibrary: the host program's central handler (messages by
' code from the database, the user, the database) and the document file server, here a folder.
Imports DBConnector
Imports SystemPublicInterface

Namespace CentralHandlerLibrary

    Public Class Handler
        Private _dbcDatabase As clsSQLiteDatabase
        Private _svrServer As ServerInterface

        ''' <summary>False: no box is shown; each message goes to Messages and MLMsg_Handler answers Reply.</summary>
        Public Property ShowMessages As Boolean = True
        Public Property Reply As MsgBoxResult = MsgBoxResult.Yes
        Public ReadOnly Property Messages As New List(Of String)

        Public ReadOnly Property UserID As Long
        Public ReadOnly Property UserName As String

        Public Sub New(ByVal dbcDatabase As clsSQLiteDatabase, ByVal lUserID As Long, ByVal sUserName As String, ByVal sServerFolder As String)
            _dbcDatabase = dbcDatabase
            _UserID = lUserID
            _UserName = sUserName
            _svrServer = New ServerInterface(sServerFolder, Me)
        End Sub

        Public ReadOnly Property DatabaseObject As iDatabaseInterface
            Get
                Return _dbcDatabase
            End Get
        End Property

        ''' <summary>The message texts are looked up by this handler itself.</summary>
        Public ReadOnly Property MultiLingualObject As Handler
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ServerInterface As ServerInterface
            Get
                Return _svrServer
            End Get
        End Property

        ''' <summary>oError is an exception or a message.</summary>
        Public Sub Err_Handler(ByVal sMethod As String, ByVal oError As Object, ByVal eStyle As MsgBoxStyle)
            Dim sMessage As String = If(TypeOf oError Is Exception, DirectCast(oError, Exception).Message, oError & "")
            Show(sMethod & ": " & sMessage, eStyle)
        End Sub

        Public Sub Msg_Handler(ByVal sMessage As String, ByVal eStyle As MsgBoxStyle)
            Show(sMessage, eStyle)
        End Sub

        Public Function MLMsg_Handler(ByVal sCode As String, ByVal eStyle As MsgBoxStyle, ByVal ParamArray aValues() As Object) As MsgBoxResult
            Return Show(GetMLMessage(sCode, aValues), eStyle)
        End Function

        ''' <summary>The text of sCode from table Messages, with {0}, {1}, ... replaced by the values; the code itself when there is none.</summary>
        Public Function GetMLMessage(ByVal sCode As String, ByVal ParamArray aValues() As Object) As String
            Dim dtsDataset As DataSet = _dbcDatabase.GetDataSet("SELECT Message FROM Messages WHERE Code = @p0", sCode)
            If _dbcDatabase.DatasetIsEmpty(dtsDataset) <> TrueFalseErrorType.FALSE_TYPE Then Return sCode
            Return String.Format(dtsDataset.Tables(0).Rows(0).Item(0).ToString, aValues)
        End Function

        Private Function Show(ByVal sMessage As String, ByVal eStyle As MsgBoxStyle) As MsgBoxResult
            If ShowMessages Then Return MsgBox(sMessage, eStyle)
            Messages.Add(sMessage)
            Return Reply
        End Function
    End Class

    ''' <summary>
    ''' The document file server: each document is kept as sFolder\DatabaseCode\ID\Filename. Its own
    ''' message texts come through the handler that made it.
    ''' </summary>
    Public Class ServerInterface
        Private _sFolder As String
        Private _chlHandler As Handler
        Private _sErrorMessage As String = ""

        Public Sub New(ByVal sFolder As String, ByVal chlHandler As Handler)
            _sFolder = sFolder
            _chlHandler = chlHandler
        End Sub

        Public Function SaveDocumentStorage(ByVal typDocumentStorage As cls_DocumentStorage, ByVal sDatabaseCode As String) As Boolean
            Return Attempt(Sub()
                               Dim sDocumentFolder As String = DocumentFolder(typDocumentStorage.ID, sDatabaseCode)
                               If Directory.Exists(sDocumentFolder) Then Directory.Delete(sDocumentFolder, True)
                               Directory.CreateDirectory(sDocumentFolder)
                               File.WriteAllBytes(Path.Combine(sDocumentFolder, Path.GetFileName(typDocumentStorage.Filename)), typDocumentStorage._FileContent)
                           End Sub)
        End Function

        ''' <summary>An empty Filename, with GetErrorMessage saying why, when nothing is stored.</summary>
        Public Function GetDocumentStorage(ByVal lID As Long, ByVal lUserID As Long, ByVal sDatabaseCode As String) As cls_FileStructure
            Dim typFileStructure As New cls_FileStructure
            Attempt(Sub()
                        Dim sFile As String = Directory.GetFiles(StoredFolder(lID, sDatabaseCode))(0)
                        typFileStructure.FileContent = File.ReadAllBytes(sFile)
                        typFileStructure.Filename = Path.GetFileName(sFile)
                    End Sub)
            Return typFileStructure
        End Function

        Public Function RemoveDocumentStorage(ByVal lID As Long, ByVal lUserID As Long, ByVal sDatabaseCode As String) As Boolean
            Return Attempt(Sub() Directory.Delete(StoredFolder(lID, sDatabaseCode), True))
        End Function

        Public Function GetErrorMessage() As String
            Return _sErrorMessage
        End Function

        Private Function DocumentFolder(ByVal lID As Long, ByVal sDatabaseCode As String) As String
            Return Path.Combine(_sFolder, sDatabaseCode, lID.ToString)
        End Function

        Private Function StoredFolder(ByVal lID As Long, ByVal sDatabaseCode As String) As String
            Dim sDocumentFolder As String = DocumentFolder(lID, sDatabaseCode)
            If Not Directory.Exists(sDocumentFolder) OrElse Directory.GetFiles(sDocumentFolder).Length = 0 Then
                Throw New FileNotFoundException(_chlHandler.GetMLMessage("ServerInterface_1", lID))
            End If
            Return sDocumentFolder
        End Function

        Private Function Attempt(ByVal actAction As Action) As Boolean
            Try
                actAction()
                _sErrorMessage = ""
                Return True
            Catch ex As Exception
                _sErrorMessage = ex.Message
                Return False
            End Try
        End Function
    End Class

End Namespace
