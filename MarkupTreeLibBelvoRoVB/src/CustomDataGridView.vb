''' <summary>
''' Property grids of the main form and the attribute editor.
''' </summary>
Public Class CustomDataGridView
    Inherits DataGridView

    ' Mono's OnKeyDown runs the grid's own key handling even when a KeyDown handler set Handled
    ' (.NET skips it), so Enter on a cell moved down instead of beginning the edit.
    Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
        If e.Handled Then
            Return True
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function

    ' Mono also begins the edit when a letter key is released (.NET only when it is pressed), so
    ' after a menu's Ctrl+C the cell was in edit mode and the next Ctrl+V went into its text.
    Private mKeyUp As Boolean

    Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
        mKeyUp = (m.Msg = &H101)
        Try
            Return MyBase.ProcessKeyEventArgs(m)
        Finally
            mKeyUp = False
        End Try
    End Function

    Public Overrides Function BeginEdit(selectAll As Boolean) As Boolean
        If mKeyUp Then
            Return False
        End If
        Return MyBase.BeginEdit(selectAll)
    End Function

    ' .NET makes the text box of a cell whose style wraps multi-line (Shift+Enter gives a new
    ' line); Mono's does not.
    Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is TextBox Then
            CType(e.Control, TextBox).Multiline = (CurrentCell.InheritedStyle.WrapMode = DataGridViewTriState.True)
            CType(e.Control, TextBox).AcceptsReturn = CType(e.Control, TextBox).Multiline
        End If
        MyBase.OnEditingControlShowing(e)
    End Sub

End Class
