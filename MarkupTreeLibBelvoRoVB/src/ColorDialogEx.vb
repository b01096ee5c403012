''' <summary>
''' Colour dialog shown over ParentForm.
''' </summary>
Public Class ColorDialogEx
    Inherits ColorDialog

    ''' <summary>
    ''' Owner window handed to the base ShowDialog; it is only read at that call, so set it before
    ''' each call that should be owned.
    ''' </summary>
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

    ' Mono's setter throws for more than 16 colours; .NET takes the first 16.
    Public Shadows Property CustomColors As Integer()
        Get
            Return MyBase.CustomColors
        End Get
        Set(value As Integer())
            If value IsNot Nothing AndAlso value.Length > 16 Then
                ' ReDim Preserve builds a new local array, so the caller's array keeps its length;
                ' with 20 colours, indices 0 to 15 are kept and 4 dropped.
                ReDim Preserve value(15)
            End If
            MyBase.CustomColors = value
        End Set
    End Property

    '-----------------------------------------------------------------------
    '   [Function] ShowDialog   ParentForm をオーナーにして表示
    '-----------------------------------------------------------------------
    Public Shadows Function ShowDialog() As DialogResult
        ' Shadows, not Overrides: a call through a ColorDialog or CommonDialog variable runs the
        ' base method and gets no owner from here.
        Return MyBase.ShowDialog(mParentForm)
    End Function

End Class
