''' <summary>
''' Order of the library's tag strings (Array.Sort before Tag1..Tag5 are stored or searched):
''' non-empty tags ascending (ordinal), empty slots last. The tag list shown is the five columns
''' joined by spaces and split again on whitespace, so the empty ones must come at the end.
''' Example: {"", "b", "a", "", ""} → {"a", "b", "", "", ""}.
''' </summary>
Public Class CustomComparer
    Implements IComparer

    '-----------------------------------------------------------------------
    '   [Function] Compare      比較
    '-----------------------------------------------------------------------
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim xX As String = CStr(x)
        Dim xY As String = CStr(y)
        If xX = "" AndAlso xY = "" Then Return 0
        If xX = "" Then Return 1
        If xY = "" Then Return -1
        Return String.CompareOrdinal(xX, xY)
    End Function

End Class
