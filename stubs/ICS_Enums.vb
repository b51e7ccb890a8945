' Stand-in for the maker's ICS_Enums library: the enums shared across the system.
Namespace ICS_Enums

    ''' <summary>Each mode has two names, one value.</summary>
    Public Enum enumFormOpeningMode
        AddNew = 0
        ADD_NEW = 0
        Edit = 1
        View = 2
        VIEW_ONLY = 2
    End Enum

    Public Enum YesNoType
        NO = 0
        YES = 1
    End Enum

End Namespace
