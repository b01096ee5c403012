Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Shared helpers used across the library and the program.
''' </summary>
Public Class CommonLibClass

    '-----------------------------------------------------------------------
    '   [Function] GetStringWithRegEx   正規表現の最初の一致の 1 番目のグループ
    '       Parameters  vText       対象文字列
    '                   vPattern    正規表現(グループを 1 つ含む)
    '                   vOptions    正規表現オプション
    '       Return      グループの文字列。一致しなければ ""
    '       例) "(^[^0-9]+).*?" と "Item12" → "Item"
    '-----------------------------------------------------------------------
    Public Shared Function GetStringWithRegEx(vText As String, vPattern As String, Optional vOptions As RegexOptions = RegexOptions.None) As String
        Dim xMatch As Match = Regex.Match(vText, vPattern, vOptions)
        If xMatch.Success Then
            Return xMatch.Groups(1).Value
        End If
        Return ""
    End Function

    '-----------------------------------------------------------------------
    '   [Function] IsKanji      全角(Shift_JIS で 2 バイト)文字なら True
    '-----------------------------------------------------------------------
    Public Shared Function IsKanji(vChar As Char) As Boolean
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(vChar.ToString) = 2
    End Function

    '-----------------------------------------------------------------------
    '   [Function] GetAppPath   アプリケーションのフォルダ(末尾の区切りなし)
    '-----------------------------------------------------------------------
    Public Shared Function GetAppPath() As String
        Return System.IO.Path.GetDirectoryName(Application.ExecutablePath)
    End Function

    '-----------------------------------------------------------------------
    '   [Function] LenB         Shift_JIS でのバイト数
    '-----------------------------------------------------------------------
    Public Shared Function LenB(vText As String) As Integer
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(vText)
    End Function

    '-----------------------------------------------------------------------
    '   [Function] QuestionBox  はい/いいえ の確認
    '       Parameters  vMessage    メッセージ
    '                   vTitle      タイトル
    '       Return      「はい」なら True
    '-----------------------------------------------------------------------
    Public Shared Function QuestionBox(vMessage As String, Optional vTitle As String = "") As Boolean
        Return MessageBox.Show(vMessage, vTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

End Class
