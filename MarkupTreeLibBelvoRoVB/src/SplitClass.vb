''' <summary>
''' Splits a text into numbered entries ("1", "2", ...). Empty pieces are kept, so "a,,b"
''' gives three entries and "" gives one empty entry.
''' </summary>
Public Class SplitClass
    Private mData As New DataClass
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public ReadOnly Property Data As DataClass
        Get
            Return mData
        End Get
    End Property
    '-----------------------------------------------------------------------
    '   [Function] SplitD   区切り文字で分割
    '       Parameters  vText       対象文字列
    '                   vDelimiter  区切り文字列（複数文字可、例 vbCrLf）
    '       Return      分割結果（Data と同じもの）
    '-----------------------------------------------------------------------
    Public Function SplitD(vText As String, vDelimiter As String) As DataClass
        mData = New DataClass
        For Each wPiece As String In Strings.Split(vText, vDelimiter)
            mData.AddData(wPiece)
        Next
        Return mData
    End Function
End Class
