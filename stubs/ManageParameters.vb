' Stand-in for the maker's ManageParameters library: the parameter manager and the Param columns.
Namespace ManageParameters

    ''' <summary>The columns of table Param that a lookup searches or returns.</summary>
    Public Enum ReturnTypes
        ID
        Code
        ShortDesc
        LongCode
    End Enum

    Public Class clsManageParameters
        Public Property CentralHandler As CentralHandlerLibrary.Handler
    End Class

End Namespace
