Imports System.Drawing.Text

''' <summary>
''' Installed fonts. GetFontList fills Data with one entry per font family, keyed by its name.
''' </summary>
Public Class FontClass
    ''' <summary>
    ''' Every lookup in this class goes through this collection, so GetFontList must be called
    ''' before ExistsFont or GetRecommendFontName.
    ''' </summary>
    Private mData As New DataClass

    ' 推奨フォントの候補(先に見つかったもの)。Windows の既定と Linux の日本語フォント
    Private Shared ReadOnly mRecommend As String() = {"メイリオ", "Meiryo", "ＭＳ ゴシック", "MS Gothic",
        "Noto Sans CJK JP", "IPAGothic", "IPAexGothic", "VL Gothic", "Takao Gothic", "Droid Sans Fallback"}

    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public ReadOnly Property Data As DataClass
        Get
            Return mData
        End Get
    End Property

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '-----------------------------------------------------------------------
    Public Sub New()
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] GetFontList   インストールされているフォントを Data に取得
    '-----------------------------------------------------------------------
    Public Sub GetFontList()
        ' Cleared first so a repeated call rebuilds the list instead of adding to the earlier one.
        mData.Clear()
        ' Using disposes the collection once the family names have been copied out as strings.
        Using xFonts As New InstalledFontCollection
            For Each xFamily As FontFamily In xFonts.Families
                ' The family name serves as both value and key, so a name lookup is a key lookup.
                mData.AddData(xFamily.Name, xFamily.Name)
            Next
        End Using
    End Sub

    '-----------------------------------------------------------------------
    '   [Function] ExistsFont   フォントがインストールされているか
    '-----------------------------------------------------------------------
    Public Function ExistsFont(vFontName As String) As Boolean
        Return mData.Exists(vFontName)
    End Function

    '-----------------------------------------------------------------------
    '   [Function] GetRecommendFontName     推奨フォント名
    '       Return      候補のうちインストールされているもの。無ければ既定のフォント
    '-----------------------------------------------------------------------
    Public Function GetRecommendFontName() As String
        ' The order of mRecommend is the priority and the first installed name wins; for example,
        ' with only IPAGothic and VL Gothic present, IPAGothic is returned.
        For Each xName As String In mRecommend
            If mData.Exists(xName) Then Return xName
        Next
        ' Used when no candidate is found in Data.
        Return Control.DefaultFont.FontFamily.Name
    End Function

End Class
