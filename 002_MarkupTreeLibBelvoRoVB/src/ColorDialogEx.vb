''' <summary>
''' Colour dialog shown over ParentForm.
''' </summary>
Public Class ColorDialogEx
    Inherits ColorDialog

    Private mParentForm As Form

    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property ParentForm As Form
        Get
            Return mParentForm
        End Get
        Set(value As Form)
            mParentForm = value
        End Set
    End Property

    '-----------------------------------------------------------------------
    '   [Function] ShowDialog   ParentForm をオーナーにして表示
    '-----------------------------------------------------------------------
    Public Shadows Function ShowDialog() As DialogResult
        Return MyBase.ShowDialog(mParentForm)
    End Function

End Class
