''' <summary>
''' Property grids of the main form and the attribute editor.
''' </summary>
Public Class CustomDataGridView
    Inherits DataGridView

End Class
