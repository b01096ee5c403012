''' <summary>
''' SQLの値をリテラル文字列にエスケープする（データベースごとに実装）
''' </summary>
Public Interface SqlModuleInterface
  ''' <summary>
  ''' Each method takes a raw value as text and returns it as a SQL literal for one database.
  ''' </summary>
  Function EscapeNumeric(ByVal aValue As String) As String
  Function EscapeString(ByVal aValue As String) As String
  Function EscapeLike(ByVal aValue As String, Optional ByVal aLikeFormat As String = "") As String
  Function EscapeDateTime(ByVal aValue As String) As String
End Interface
