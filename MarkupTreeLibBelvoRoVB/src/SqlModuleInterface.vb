''' <summary>
''' エスケープ処理を行う
''' </summary>
''' <remarks></remarks>
Public MustInherit Class SqlModuleBaseClass
  Implements SqlModuleInterface

  ''' <summary>
  ''' All members are abstract, and the protected constructor means only subclasses can be created.
  ''' </summary>
  Public MustOverride Function EscapeNumeric(ByVal aValue As String) As String Implements SqlModuleInterface.EscapeNumeric

  Public MustOverride Function EscapeString(ByVal aValue As String) As String Implements SqlModuleInterface.EscapeString

  Public MustOverride Function EscapeLike(ByVal aValue As String, Optional ByVal aLikeFormat As String = "") As String Implements SqlModuleInterface.EscapeLike

  Public MustOverride Function EscapeDateTime(ByVal aValue As String) As String Implements SqlModuleInterface.EscapeDateTime

  Protected Sub New()
  End Sub

End Class

''' <summary>
''' sqlite文字列エスケープモジュール
''' </summary>
''' <remarks></remarks>
Public Class SqlModuleSQLite
  Inherits SqlModuleBaseClass

  Public Overrides Function EscapeNumeric(ByVal aValue As String) As String
    ' Text that is not numeric becomes the SQL null literal.
    If IsNumeric(aValue) = False Then Return "null"
    Dim wDec As Decimal
    ' Parsing uses the current culture, while output uses the invariant culture, so the decimal
    ' separator is always '.'.
    If Decimal.TryParse(aValue, System.Globalization.NumberStyles.Any, Nothing, wDec) Then Return wDec.ToString(System.Globalization.CultureInfo.InvariantCulture)
    ' Reached when the number does not fit Decimal, e.g. "1e30" becomes 1E+30 through a round-trip
    ' Double.
    Return CDbl(aValue).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
  End Function

  Public Overrides Function EscapeString(ByVal aValue As String) As String
    ' Quotes are doubled inside single quotes, e.g. it's becomes 'it''s'.
    Return "'" & Replace(aValue, "'", "''") & "'"
  End Function

  Public Overrides Function EscapeLike(ByVal aValue As String, Optional ByVal aLikeFormat As String = "") As String
    ' Backslashes are doubled first so the escapes added for % and _ are not doubled again.
    Dim rtn As String = aValue.Replace("\", "\\").Replace("'", "''").
      Replace("%", "\%").Replace("_", "\_")
    ' The format is applied after escaping, so wildcards in it stay active; e.g. "a_b" with "{0}%"
    ' gives 'a\_b%' escape '\'.
    If aLikeFormat <> "" Then rtn = String.Format(aLikeFormat, rtn)
    EscapeLike = "'" & rtn & "' escape '\'"
  End Function


  Public Overrides Function EscapeDateTime(ByVal aValue As String) As String
    If aValue <> "" Then
      ' Empty or Nothing gives null; otherwise slashes become hyphens, so yyyy/MM/dd text is
      ' stored as yyyy-MM-dd.
      Return "'" & Replace(Replace(aValue, "'", "''"), "/", "-") & "'"
    Else
      Return "null"
    End If
  End Function

End Class
