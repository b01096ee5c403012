''' <summary>
''' Text column of the property grids.
''' </summary>
Public Class DataGridViewMyColumn
    Inherits DataGridViewTextBoxColumn

End Class
