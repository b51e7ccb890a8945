' Stand-in for the maker's CommonLibrary: the form helper that DocumentStorage calls.
Namespace CommonLibrary

    Public Class CommonFunctions
        ''' <summary>
        ''' Makes the inputs of a form read-only: text boxes, check boxes and the browse buttons
        ''' (the "..." buttons). Other buttons, such as Exit, stay usable.
        ''' </summary>
        Public Sub ChangeReadonlyForm(ByVal ctlParent As Control, ByVal bReadOnly As Boolean)
            For Each ctlControl As Control In ctlParent.Controls
                If TypeOf ctlControl Is TextBoxBase Then
                    DirectCast(ctlControl, TextBoxBase).ReadOnly = bReadOnly
                ElseIf TypeOf ctlControl Is CheckBox OrElse (TypeOf ctlControl Is Button AndAlso ctlControl.Text = "...") Then
                    ctlControl.Enabled = Not bReadOnly
                End If
                ChangeReadonlyForm(ctlControl, bReadOnly)
            Next
        End Sub
    End Class

End Namespace
