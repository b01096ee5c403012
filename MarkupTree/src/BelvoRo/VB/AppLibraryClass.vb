' Searches the Library table in SQLite for whitespace-separated terms and passes each matching row
' to a callback. Each term becomes an OR block named by its position, and a root AND block named
' "条件" joins them, so a row must match every term but may match any column within a term. A term
' starting with # matches the five tag columns; any other term matches Name, and also TextData
' when FullTextSearch is set. The reader is closed when Search returns, so the callback must use
' the row at once and must not keep the reader.
Option Explicit On
Option Strict On

Imports System.Data.SQLite
Imports System.Text.RegularExpressions
Imports MarkupTree.BelvoRo.VB
Imports MarkupTreeLib.BelvoRo.VB

Namespace BelvoRo.VB
  Public Class AppLibraryClass
    ''' <summary>
    ''' Read only by CreateWhere, so it must be set before calling Search to take effect.
    ''' </summary>
    Private mFullTextSearch As Boolean

    Public Property FullTextSearch() As Boolean
      Get
        Return mFullTextSearch
      End Get

      Set(ByVal Value As Boolean)
        mFullTextSearch = Value
      End Set
    End Property

    Public Delegate Sub SearchCallback(ByVal vReader As SQLiteDataReader)

    ''' <summary>
    ''' Registers an OR block in vSqlCreate under the name vNo, which Search later looks up by the
    ''' same name. For "#html", Tag1 through Tag5 are compared with like and the "%{0}%" pattern, or
    ''' with exact equality when vUnLike is True; for "html", Name is compared with like.
    ''' </summary>
    Private Sub CreateWhere(ByVal vSqlCreate As SqlCreateClass,
                            ByVal vSearchString As String,
                            ByVal vNo As String,
                            Optional ByVal vUnLike As Boolean = False)

      Dim Block As SqlBlockClass = vSqlCreate.Block("or", vNo, "")

      ' Only the leading # is removed, so "#a#b" searches the tags for "a#b".
      If Regex.Match(vSearchString, "^#").Success = True Then
        Dim SearchString As String
        If vUnLike = False Then
          SearchString = Regex.Replace(vSearchString, "^#", "")
          Block.AddOperator("Tag1", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
          Block.AddOperator("Tag2", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
          Block.AddOperator("Tag3", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
          Block.AddOperator("Tag4", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
          Block.AddOperator("Tag5", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
        Else
          SearchString = Regex.Replace(vSearchString, "^#", "")
          Block.AddOperator("Tag1", "=", SearchString, SqlCreateClass.enumDataType.T_STRING, "")
          Block.AddOperator("Tag2", "=", SearchString, SqlCreateClass.enumDataType.T_STRING, "")
          Block.AddOperator("Tag3", "=", SearchString, SqlCreateClass.enumDataType.T_STRING, "")
          Block.AddOperator("Tag4", "=", SearchString, SqlCreateClass.enumDataType.T_STRING, "")
          Block.AddOperator("Tag5", "=", SearchString, SqlCreateClass.enumDataType.T_STRING, "")
        End If
      Else
        Dim SearchString As String = vSearchString
        Block.AddOperator("Name", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
        ' Plain terms search the body text only when full-text search is on; tag terms ignore this
        ' flag.
        If mFullTextSearch = True Then
          Block.AddOperator("TextData", "like", SearchString, SqlCreateClass.enumDataType.T_STRING, "%{0}%")
        End If
      End If
      Block = Nothing
    End Sub

    Public Sub Search(ByVal vSearchText As String,
                      ByVal pSearchCallback As SearchCallback,
                      Optional ByVal vAddTextData As Boolean = False,
                      Optional ByVal vUnLike As Boolean = False,
                      Optional ByVal vWithOutMarkupTree As Boolean = False)

      Dim SqlCreate As New SqlCreateClass(New SqlModuleSQLite)
      Dim Block As New SqlBlockClass(SqlCreate)
      Dim SearchBlockNum As Integer = 0
      ' "css  html" splits into two terms, giving blocks "1" and "2". Leading whitespace yields an
      ' empty first term, and that term still gets its own block.
      Dim SearchStringArray() As String = Regex.Split(vSearchText, "\s+")
      Dim SearchString As String
      For Each SearchString In SearchStringArray
        SearchBlockNum = SearchBlockNum + 1
        '検索文字列から sql.where 文を作成する
        CreateWhere(SqlCreate, SearchString, CStr(SearchBlockNum), vUnLike)
      Next

      With SqlCreate
        ' The root block ANDs the per-term blocks together; its name is what the Where line below
        ' uses to build the final clause.
        Dim WhereBlock As SqlBlockClass = .Block("and", "条件", "")
        Dim j As Integer
        For j = 1 To SearchBlockNum
          ' Links the block that CreateWhere registered for term j into the root block, so the
          ' numbering here must match the numbering used in the loop above.
          WhereBlock.Add(SqlCreate.Block(CStr(j), "SqlBlockClassNullString", ""))
        Next

        ' The exclusion block requires that none of the five tags equals "MarkupTree", and it is
        ' ANDed with the term conditions.
        If vWithOutMarkupTree = True Then
          Dim WithOutBlock As SqlBlockClass = SqlCreate.Block("and", "除外", "")
          WithOutBlock.AddOperator("Tag1", "!=", "MarkupTree", SqlCreateClass.enumDataType.T_STRING, "")
          WithOutBlock.AddOperator("Tag2", "!=", "MarkupTree", SqlCreateClass.enumDataType.T_STRING, "")
          WithOutBlock.AddOperator("Tag3", "!=", "MarkupTree", SqlCreateClass.enumDataType.T_STRING, "")
          WithOutBlock.AddOperator("Tag4", "!=", "MarkupTree", SqlCreateClass.enumDataType.T_STRING, "")
          WithOutBlock.AddOperator("Tag5", "!=", "MarkupTree", SqlCreateClass.enumDataType.T_STRING, "")
          WhereBlock.Add(SqlCreate.Block("除外", "SqlBlockClassNullString", ""))
        End If
        WhereBlock = Nothing

        ' Columns come back in this order, Name and then Tag1 to Tag5, with TextData sixth only
        ' when vAddTextData is True, so the callback can read them by ordinal.
        .PushItem("Name")
        .PushItem("Tag1")
        .PushItem("Tag2")
        .PushItem("Tag3")
        .PushItem("Tag4")
        .PushItem("Tag5")
        If vAddTextData = True Then
          .PushItem("TextData")
        End If
        .TableName = "Library"

        .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()

        .OtherOption = "order by Name"
        ' Each row is handed to the callback as soon as it is read; nothing is buffered before the
        ' reader is closed.
        Dim Reader As SQLiteDataReader = gSqlLib.GetReader(.CreateSelect)
        With Reader
          While .Read()
            pSearchCallback.Invoke(Reader)
          End While
          .Close()
        End With
      End With
    End Sub
  End Class
End Namespace
