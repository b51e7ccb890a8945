Imports CommonLibrary

''' <summary>
''' Holds one CommonFunctions instance, shared by every class in this library.
''' </summary>
Public Module Mod_Global
    '/// The common function object.
    Friend gcmlFunction As New CommonFunctions

End Module
