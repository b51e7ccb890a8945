' Stand-in for the maker's SystemPublicInterface library: the record classes passed between the
' parts of the system.
Namespace SystemPublicInterface

    ''' <summary>One stored document; the members starting with _ are not columns of the table.</summary>
    Public Class cls_DocumentStorage
        Public Property ID As Long
        Public Property Description As String = ""
        Public Property Filename As String = ""
        Public Property Filename_System As String = ""
        Public Property Notes As String = ""
        Public Property CategoryID As Long
        Public Property ReferenceTypeID As Long
        Public Property ReferenceID As Long
        Public Property VersionNo As String = ""
        Public Property Active As Integer
        Public Property LastUpdated As Date
        Public Property UserID As Long

        Public Property _FileContent As Byte()
        Public Property _FileContent_Changed As Boolean
        Public Property _IsDeleted As Boolean
        Public Property _CategoryCode As String = ""
        Public Property _CategoryDesc As String = ""
        Public Property _Username As String = ""
        Public Property _ActiveDesc As String = ""

        Public Function Clone() As cls_DocumentStorage
            Dim typClone As cls_DocumentStorage = DirectCast(MemberwiseClone(), cls_DocumentStorage)
            If _FileContent IsNot Nothing Then typClone._FileContent = DirectCast(_FileContent.Clone(), Byte())
            Return typClone
        End Function
    End Class

    Public Class cls_FileStructure
        Public Property Filename As String = ""
        Public Property FileContent As Byte()
    End Class

End Namespace
