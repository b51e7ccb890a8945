' Stand-in for the maker's AdvancedTextBox library: a plain text box, and the lookup box that
' shows a Param row of ParamName by its code.
Imports DBStructure
Imports ManageParameters

Namespace AdvancedTextBox

    Public Enum DisplayMode
        Search
    End Enum

    Public Class StdTextBox
        Inherits TextBox
    End Class

    ''' <summary>
    ''' Shows the Code of the Param row whose ID it holds; a code typed into it finds its ID and
    ''' Description when the box is left (ID 0 when the code is unknown).
    ''' </summary>
    Public Class AdvancedTextBox
        Inherits TextBox

        Public Property ID As Long
        Public Property Code As String = ""
        Public Property Description As String = ""
        Public Property ParamName As String = ""
        Public Property CentralHandler As CentralHandlerLibrary.Handler

        ' The designer's settings of the lookup box.
        Public Property AlwaysExactMatch As Boolean
        Public Property BrowseButton As Button
        Public Property DetailsObject As Object
        Public Property DisableMoveToNextField As Boolean
        Public Property MenuName As String
        Public Property Mode As DisplayMode
        Public Property NumericValue As Double
        Public Property SearchField1Value As String
        Public Property SearchField2Value As String
        Public Property SuppressLookup As Boolean

        ''' <summary>Fills Code, Description and the text from ID; lID, when not 0, becomes the ID first.</summary>
        Public Sub PopulateDetails(ByVal lID As Long)
            If lID <> 0 Then ID = lID
            Code = Lookup(ReturnTypes.ID, ID, ReturnTypes.Code)
            Description = Lookup(ReturnTypes.ID, ID, ReturnTypes.ShortDesc)
            Text = Code
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            Code = Text.Trim
            ID = CLng(Val(Lookup(ReturnTypes.Code, Code, ReturnTypes.ID)))
            Description = Lookup(ReturnTypes.Code, Code, ReturnTypes.ShortDesc)
            MyBase.OnLeave(e)
        End Sub

        Private Function Lookup(ByVal eSearchField As ReturnTypes, ByVal vValue As Object, ByVal eReturnField As ReturnTypes) As String
            Dim typConnection As clsConnectionVars = clsCommonFunctions.InitialiseConnectionVar(CentralHandler, CentralHandler.DatabaseObject, CentralHandler.MultiLingualObject, Nothing)
            Return clsParamVar.GetValue(typConnection, ParamName, eSearchField, vValue, eReturnField, False, True)
        End Function
    End Class

End Namespace
