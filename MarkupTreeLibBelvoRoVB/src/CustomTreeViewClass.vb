''' <summary>
''' Tree view of the main form (FormMarkupMain.TreeView1).
''' </summary>
Public Class CustomTreeViewClass
    Inherits TreeView

End Class
