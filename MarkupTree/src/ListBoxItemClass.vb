''' <summary>
''' Pairs a display string with a TreeNode; both read back as Nothing until Add sets them.
''' </summary>
Public Class ListBoxItemClass

    Private mText As String
    Private mNode As TreeNode


    ''' <summary>
    ''' Calling Add again replaces the stored pair rather than appending to it.
    ''' </summary>
    Public Sub Add(vText As String, vNode As TreeNode)
        mText = vText
        mNode = vNode
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public ReadOnly Property Node() As TreeNode
        Get
            Return mNode
        End Get
    End Property

End Class
