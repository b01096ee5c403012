' Builds SQL text from accumulated state: column names in mItem, already escaped literals in
' mValue, plus table name, Where, UpdateFrom and OtherOption strings. The SqlModuleInterface
' passed to New escapes every value at push time, so the Create functions only join strings. Named
' SqlBlockClass objects kept in mBlockData build WHERE text, which the caller copies into Where.
' Each Create function stores its result in the SQL property. AllClear resets the builder for
' reuse.
Imports System.Text
Imports System.Data.SQLite

''' <summary>
''' sqlを作成する為のクラス
''' 線の接続ごとに１個作るようにする
''' </summary>
''' <remarks></remarks>
Public Class SqlCreateClass

  Public Enum enumDataType As Integer
    T_STRING = 0       '文字列指定
    T_NUMERIC = 1      '数字指定
    T_DATE = 2         '日付指定
  End Enum

#Region " 公開プロパティ "

  '***********************************************************************************************
  '	機能	：テーブル名
  '	備考	：
  '***********************************************************************************************
  Public Property TableName() As String
    Get
      Return mTableName
    End Get
    Set(ByVal Value As String)
      mTableName = Value
    End Set
  End Property

  '***********************************************************************************************
  '	機能	：条件文
  '	備考	：
  '***********************************************************************************************
  Public Property Where() As String
    Get
      Return mWhere
    End Get
    Set(ByVal Value As String)
      mWhere = Value
    End Set
  End Property

  '***********************************************************************************************
  '	機能	：その他設定
  '	備考	：このオプションは原則使ってはいけない
  '***********************************************************************************************
  Public Property OtherOption() As String
    Get
      Return mOtherOption
    End Get
    Set(ByVal Value As String)
      mOtherOption = Value
    End Set
  End Property

  '***********************************************************************************************
  '	機能	：作成されたSQL文
  '	備考	：
  '***********************************************************************************************
  Public Property [SQL]() As String
    Get
      Return mSQL
    End Get
    Set(ByVal Value As String)
      mSQL = Value
    End Set
  End Property

  '***********************************************************************************************
  '	機能	：UPDATE From
  '	備考	：
  '***********************************************************************************************
  Public Property UpdateFrom() As String
    Get
      Return mUpdateFrom
    End Get
    Set(ByVal Value As String)
      mUpdateFrom = Value
    End Set
  End Property

  '***********************************************************************************************
  '	機能	：Itemを取得する句
  '	備考	：
  '***********************************************************************************************
  Default Public ReadOnly Property Item(ByVal vIndex As Integer) As String
    Get
      ' Positions are 1-based; 0, negatives or anything past the end give an empty string instead
      ' of throwing.
      If vIndex > mItem.Count Or vIndex <= 0 Then Return ""

      Return CType(mItem.Item(vIndex - 1), String)
    End Get
  End Property

  '***********************************************************************************************
  '	機能	：全てのItemを
  '	備考	：
  '***********************************************************************************************
  Public ReadOnly Property ItemCount() As Short
    Get
      ' CShort throws once more than 32767 items are pushed.
      ItemCount = CShort(mItem.Count)
    End Get
  End Property

  '***********************************************************************************************
  '	機能	：Valueを取得する句
  '	備考	：
  '***********************************************************************************************
  Public ReadOnly Property Value(ByVal vIndex As Integer) As String
    Get
      If vIndex > mValue.Count Or vIndex <= 0 Then Return ""

      Return CType(mValue.Item(vIndex - 1), String)
    End Get
  End Property

  '***********************************************************************************************
  '	機能	：全てのItemを
  '	備考	：
  '***********************************************************************************************
  Public ReadOnly Property ValueCount() As Integer
    Get
      ValueCount = mValue.Count
    End Get
  End Property

  '***********************************************************************************************
  '	機能	：SQL作成ルールモジュールプロパティ
  '	備考	：
  '***********************************************************************************************
  Public ReadOnly Property SqlModule() As SqlModuleInterface
    Get
      Return mSqlModule
    End Get
  End Property

#End Region

#Region " 公開関数/Sub "

  '***********************************************************************************************
  '	機能	：全ての引数を消去
  '	備考	：全てのItem/Value/IndexArrayを消去する
  '***********************************************************************************************
  Public Sub AllClear()

    mTableName = ""
    mWhere = ""
    mOtherOption = ""
    mSQL = ""
    mUpdateFrom = ""
    ' mBlockData is not cleared, so blocks created through Block survive AllClear.
    mItem.Clear()
    mValue.Clear()
    mIndex.Clear()

  End Sub

  '***********************************************************************************************
  '	機能	：Value全てを消去する
  '	備考	：
  '***********************************************************************************************
  Public Sub ValueClear()

    mValue.Clear()

  End Sub

  '***********************************************************************************************
  '	機能	：Itemのすでにあるものを末尾に移動する関数
  '	備考	：
  '***********************************************************************************************
  Public Sub PushItem(ByVal vItem As String)

    '2周目以降の場合,移動
    If mIndex.Contains(vItem) Then
      ' A name already pushed is written back with its stored position, so it keeps its place;
      ' e.g. pushing a, b, a leaves mItem as [a, b].
      AddHashString(mIndex, CType(mIndex.Item(vItem), String), vItem)
    Else
      ' A new name gets the next 1-based position, stored as a string and read back with CInt.
      AddHashString(mIndex, CStr(mIndex.Count + 1), vItem)
    End If

    '新しく追加
    AddArrayList(mItem, vItem, CInt(mIndex.Item(vItem)))

  End Sub

  '***********************************************************************************************
  '	機能	：Valueのプッシュ
  '	備考	：
  '***********************************************************************************************
  Public Sub PushValue(ByVal vValue As String, Optional ByVal vDataType As enumDataType = enumDataType.T_STRING)

    ' Values are always appended at the end; they pair with items only by position, not by name.
    AddDataSub(vValue, mValue.Count + 1, vDataType)

  End Sub

  '***********************************************************************************************
  '	機能	：ItemとValueを同時に設定する関数
  '	備考	：
  '***********************************************************************************************
  Public Sub PushItemAndValue(ByVal vItem As String, ByVal vValue As String, Optional ByVal vDataType As enumDataType = enumDataType.T_STRING)

    'Indexの処理
    If mIndex.Contains(vItem) Then
      ' Same position rule as PushItem: a repeated name overwrites its item in place, while the
      ' value below is still appended, so item and value counts match only while names are
      ' distinct.
      AddHashString(mIndex, CType(mIndex.Item(vItem), String), vItem)
    Else
      AddHashString(mIndex, CStr(mIndex.Count + 1), vItem)
    End If

    'Itemの処理
    AddArrayList(mItem, vItem, CInt(mIndex.Item(vItem)))

    'Valueの処理
    AddDataSub(vValue, mValue.Count + 1, vDataType)

  End Sub

#End Region

#Region " 内部関数/Sub  "

  '************************************************************************
  '		関数		:値の設定
  '		引数		:
  '		返り値	:
  '		機能		:内部で使用・・・VBに付いているReplace関数を使用している為
  '************************************************************************
  Private Sub AddDataSub(ByVal vValue As String, ByVal vIndex As Integer, ByVal vDataType As enumDataType)

    '文字列指定の場合
    If vDataType = enumDataType.T_STRING Then

      ' Values go through the SQL module here, so mValue holds finished literals and the Create
      ' functions insert them verbatim.
      AddArrayList(mValue, mSqlModule.EscapeString(vValue), vIndex)

      '数字指定の場合
    ElseIf vDataType = enumDataType.T_NUMERIC Then

      ' A type outside the three enum members matches no branch and adds no value.
      AddArrayList(mValue, mSqlModule.EscapeNumeric(vValue), vIndex)

      '日付時刻指定の場合
    ElseIf vDataType = enumDataType.T_DATE Then

      AddArrayList(mValue, mSqlModule.EscapeDateTime(vValue), vIndex)

    End If

  End Sub
#End Region

#Region " クエリー文作成関数 "

  '***********************************************************************************************
  '	機能	：INSERT文を作成
  '	備考	：
  '***********************************************************************************************
  Public Function CreateInsert() As String

    Dim vCount As Integer = 0
    Dim vSQL As New StringBuilder

    '基本チェック
    Check()

    '挿入文
    vSQL.Append("insert into ")
    ' The table name is inserted as given, with no quoting.
    vSQL.Append(mTableName)
    vSQL.Append(" (")

    '挿入項目の設定
    Dim vItems(mItem.Count - 1) As String
    For Each vValue As String In mItem
      vItems(vCount) = vValue
      vCount += 1
    Next
    ' Example: items [name, age] and values ['x', 3] give "insert into t (name, age) values ('x',
    ' 3)".
    vSQL.Append(String.Join(", ", vItems))

    vSQL.Append(") values (")

    '値の設定
    Dim vValues(mValue.Count - 1) As String
    vCount = 0
    For Each vValue As String In mValue
      vValues(vCount) = vValue
      vCount += 1
    Next
    vSQL.Append(String.Join(", ", vValues))

    vSQL.Append(")")
    mSQL = vSQL.ToString
    Return mSQL

  End Function

  '***********************************************************************************************
  '	機能	：UPDATE文を作成
  '	備考	：
  '***********************************************************************************************
  Public Function CreateUpdate() As String

    Dim vCount As Integer = 0
    Dim vSQL As New StringBuilder

    '基本チェック
    Check()

    '挿入文
    vSQL.Append("update ")
    vSQL.Append(mTableName)
    vSQL.Append(" set ")

    '挿入項目の設定
    Dim vUpdates(mItem.Count - 1) As String
    For Each vItem As String In mItem
      ' Items pair with values by list position, e.g. "update t set a='x', b=2".
      vUpdates(vCount) = vItem & "=" & CStr(mValue(vCount))
      vCount += 1
    Next
    vSQL.Append(String.Join(", ", vUpdates))

    'FROM 設定
    If Trim(mUpdateFrom) <> "" Then
      vSQL.Append(" From ")
      vSQL.Append(mUpdateFrom)
    End If

    '全件の後半部分
    If Trim(mWhere) <> "" Then
      vSQL.Append(" where ")
      vSQL.Append(mWhere)
    End If
    mSQL = vSQL.ToString
    Return mSQL

  End Function

  '***********************************************************************************************
  '	機能	：DELETE文を作成
  '	備考	：
  '***********************************************************************************************
  Public Function CreateDelete() As String

    ' No Check here; items and values are ignored, and with no Where every row of the table is
    ' deleted.
    Dim vSQL As String = ""
    Dim vWhere As String = ""

    'シンプルな例
    vSQL = "delete from " & mTableName

    '条件
    If Trim(mWhere) <> "" Then
      vWhere = " where " & mWhere
    End If

    mSQL = vSQL & vWhere
    Return mSQL

  End Function

#End Region

#Region " - SELECT文作成関数/Function/Property - "

  '***********************************************************************************************
  '	機能	：SELECT文を作成
  '	備考	：
  '***********************************************************************************************
  Public Function CreateSelect() As String

    Dim vSQL As New StringBuilder
    Dim vCount As Integer = 0

    '挿入文
    If mItem.Count = 0 Then Throw New Exception("Itemに何も設定されていません")

    vSQL.Append("select ")

    '挿入項目の設定
    Dim vItems(mItem.Count - 1) As String

    For Each vItem As String In mItem
      vItems(vCount) = vItem
      vCount += 1
    Next
    vSQL.Append(String.Join(", ", vItems))

    vSQL.Append(" from ")
    vSQL.Append(mTableName)

    '全件の後半部分
    If Trim(mWhere) <> "" Then
      vSQL.Append(" where ")
      vSQL.Append(mWhere)
    End If

    If Trim(mOtherOption) <> "" Then
      ' Appended last after one space, so it must be text that is valid after the WHERE clause.
      vSQL.Append(" " & mOtherOption)
    End If

    mSQL = vSQL.ToString
    Return mSQL

  End Function

#End Region

#Region " SqlのWhere部を作成 "

  '***********************************************************************************************
  '	機能	：WhereBlockの設定
  '	備考	：
  '***********************************************************************************************
  Public Function Block(ByVal vValue1 As String, Optional ByVal vValue2 As String = "SqlBlockClassNullString", Optional ByVal vValue3 As String = "") As SqlBlockClass

    'サイズにより処理を分ける
    If vValue2 = "SqlBlockClassNullString" Then

      '一つしか指定されていない場合：キーで取得
      If mBlockData.Exists(vValue1) Then
        Return CType(mBlockData.DataReference(vValue1), SqlBlockClass)
      Else
        ' A lookup of an unknown key returns Nothing rather than creating a block.
        Return Nothing
      End If

    Else

      '既にあればそれを返す
      If mBlockData.Exists(vValue2) Then
        Block = CType(mBlockData.DataReference(vValue2), SqlBlockClass)
      Else
        ' The new block gets this builder and is stored under vValue2, so later one-argument calls
        ' such as Block(key) return the same object.
        Block = New SqlBlockClass(Me)
        mBlockData.AddReference(Block, vValue2)
      End If

      '命名やオプション
      Block.LogicalOperator = vValue1
      If vValue3 <> "" Then Block.OptionValue = vValue3

    End If

  End Function

#End Region

#Region " - コンストラクタ/デストラクタ - "

  '***********************************************************************************************
  '	機能	：コンストラクタ
  '	備考	：
  '***********************************************************************************************
  Public Sub New(ByVal aSqlModule As SqlModuleInterface)

    mSqlModule = aSqlModule
  End Sub

#End Region

#Region " 内部関数 "

  '***********************************************************************************************
  '	機能	：値チェック
  '	備考	：
  '***********************************************************************************************
  Private Sub Check()

    ' Checks run in this order, so an empty item list is reported before an empty value list or a
    ' count mismatch.
    If mItem.Count = 0 Then Throw New Exception("Itemに何も設定されていません")
    If mValue.Count = 0 Then Throw New Exception("Valueに何も設定されていません")

    If mItem.Count <> mValue.Count Then Throw New Exception("ItemとValueの数が一致しません")
  End Sub

  '***********************************************************************************************
  '	機能	：Hashtableに新しい要素を追加する関数
  '	備考	：名前が既にいるか調べて処理
  '***********************************************************************************************
  Private Sub AddHashString(ByVal vHash As Hashtable, ByVal vValue As String, ByVal vName As String)

    If Not vHash.Contains(vName) Then
      vHash.Add(vName, vValue)
    Else
      ' Hashtable.Add throws on a duplicate key, so the old entry is removed first; the net effect
      ' is a replace.
      vHash.Remove(vName)
      vHash.Add(vName, vValue)
    End If

  End Sub

  '***********************************************************************************************
  '	機能	：ArrayListに値を代入
  '	備考	：Index以下の場合新しく追加、それ以外の場合上書きする
  '***********************************************************************************************
  Private Sub AddArrayList(ByVal vArray As ArrayList, ByVal vValue As String, ByVal vIndex As Integer)

    With vArray

      '比較
      If .Count >= vIndex Then
        .Item(vIndex - 1) = vValue
      Else
        .Add(vValue)
      End If

    End With

  End Sub

#End Region

#Region " 内部変数 "

  Private mTableName As String    'テーブル名
  Private mWhere As String     '条件
  Private mOtherOption As String  'その他
  Private mSQL As String       '作成されたSQL

  Private mUpdateFrom As String   'UPDATEの時の

  Private mBlockData As New DataClass   'コマンドハッシュテーブル

  Private mItem As New ArrayList            '項目
  Private mValue As New ArrayList         '値
  ''' <summary>
  ''' Maps each item name to its 1-based position in mItem, stored as a string.
  ''' </summary>
  Private mIndex As New Hashtable           '要素と番号の相関

  Private mSqlModule As SqlModuleInterface

#End Region

End Class
