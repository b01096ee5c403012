' Keeps a searchable library of named text snippets in SQLite, where each entry is keyed by its
' name plus up to five tag words, and every distinct tag word is also stored in a Tag table that
' feeds an incremental-search popup. Searches go through gAppLibrary.Search, which hands records
' back to SearchResult to fill the list view. Insert, Delete and update all run inside gSqlLib
' transactions opened by the button handlers, and an update is a Delete followed by an Insert.
' Selecting, dragging or copying a row re-reads it through the SQL from GetLibrarySelectSql. CSV
' import reuses Insert with a report file, export writes every row back out, and form layout and
' menu check states are restored on Load and saved on close through mCtrl.
Imports System.IO
Imports System.Text.RegularExpressions
Imports MarkupTreeLib.BelvoRo.VB
Imports MarkupTree.BelvoRo.VB

Public Class FormLibrary

    ''' <summary>
    ''' Routes messages by key: "Err" and "Info" go to message boxes and "SBar" goes to the status
    ''' label, as registered in FormLibrary_Load. It is assigned only there, so MessageOut cannot be
    ''' used before Load has run.
    ''' </summary>
    Private WithEvents mMsg As MessageControlClass
    ''' <summary>
    ''' Built by the field initializer with this form as owner. Its eCustomLoad and eCustomSave
    ''' events are handled at the end of the class to persist the three search-option menu check
    ''' states.
    ''' </summary>
    Private WithEvents mCtrl As New CtrlSaveLoadClass(Me)    'セーブロードクラス

    ''' <summary>
    ''' Its IsConversion value backs ImeInput, which both key-up handlers use to hide the popup
    ''' while IME composition is in progress.
    ''' </summary>
    Protected WithEvents mIme As ImeClass

    ''' <summary>
    ''' True while the IME is converting. txtTag_KeyUp and txtSearch_KeyUp then hide the suggestion
    ''' popup and stop, so partly composed text never triggers a tag lookup.
    ''' </summary>
    Public ReadOnly Property ImeInput As Boolean
        Get
            Return (mIme.IsConversion)
        End Get
    End Property

    ''' <summary>
    ''' A single popup shared by txtTag and txtSearch. It is created in the constructor, placed by
    ''' ShowIncrementalSearch, hidden by HideIncrementalSearchForm and closed on FormClosed.
    ''' </summary>
    Private mFormIncrementalSearch As FormIncrementalSearch
    ''' <summary>
    ''' Replaced whenever CreateContextMenuListView runs, which clears the previous menu's items
    ''' first.
    ''' </summary>
    Private mContextMenu As AppLibraryMenuClass
    Private mImeInput As Boolean

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mFormIncrementalSearch = New FormIncrementalSearch
        mIme = New ImeClass
    End Sub

    Private Sub FormLibrary_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Mono's Application.Exit (全て終了) disposes the closed form a second time.
        If mIme IsNot Nothing Then mIme.Dispose()
        ' Clearing mIme after disposing it makes a repeated Disposed call skip the Dispose above.
        ' The other fields are released the same way.
        mIme = Nothing
        mMsg = Nothing
        mCtrl = Nothing
        mFormIncrementalSearch = Nothing
    End Sub


    ''' <summary>
    ''' Order matters here. mMsg is registered before anything that reports through it, and the
    ''' Copy16 icon is in ImageList1 before the menu class receives the list. Settings are restored
    ''' next, and the tables are created before the first Search queries them. Failures are shown
    ''' with MsgBox directly because mMsg may not exist yet.
    ''' </summary>
    Private Sub FormLibrary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With SplitContainer1
                .Panel1MinSize = 250
                .Panel2MinSize = 320
            End With

            ' フォント一括設定 
            Dim vAppFont As New AppFontSettingClass
            vAppFont.SetFont(Me)


            'MessageBoxコントロールクラスの生成
            mMsg = New MessageControlClass
            With mMsg
                .Form = Me
                'ステータスラベルをコントロールに登録
                .RegisterObject("Err", "MsgBox1", New MsgboxMessage("MarkupTree", MsgBoxStyle.Critical))
                .RegisterObject("Info", "MsgBox2", New MsgboxMessage("MarkupTree", MsgBoxStyle.Information))
                .RegisterObject("SBar", StatusLabel1.Name, New StatusLabelMessage(StatusLabel1))
            End With
            ' Column 0 holds the entry name and column 1 the joined tag text that SearchResult
            ' writes.
            livResult.Columns(0).Width = 150
            livResult.Columns(1).Width = 150

            '   コピーボタン用のアイコンをイメージリストに追加
            ImageList1.Images.Add("Copy16", My.Resources.Copy16)

            '   コンテキストメニュー生成
            CreateContextMenuListView()

            'フォーム設定の復帰
            LoadLibraryFormSetting()

            'テーブル生成
            CreateDatabase()

            ' Search only appends rows, so every caller clears the list before calling it.
            livResult.Items.Clear()
            Search()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The full-text flag is copied to gAppLibrary before the search runs, and the perfect-match
    ''' and without-MarkupTree menu checks go in as arguments. SearchResult is passed as the
    ''' callback that receives the records.
    ''' </summary>
    Private Sub Search()
        gAppLibrary.FullTextSearch = mnuFullTextSearch.Checked
        gAppLibrary.Search(txtSearch.Text, AddressOf SearchResult, False, mnuPerfectMatch.Checked, mnuWithOutMarkupTree.Checked)
    End Sub

    ''' <summary>
    ''' Reads the reader's current row without calling Read, so it expects a reader that is already
    ''' positioned on a record. It adds one list item per call.
    ''' </summary>
    Public Sub SearchResult(ByVal vReader As Data.SQLite.SQLiteDataReader)
        With vReader
            'ツリーを生成するデータクラス
            Dim vTagData As New DataClass
            vTagData.AddData(.GetString(.GetOrdinal("Tag1")))
            vTagData.AddData(.GetString(.GetOrdinal("Tag2")))
            vTagData.AddData(.GetString(.GetOrdinal("Tag3")))
            vTagData.AddData(.GetString(.GetOrdinal("Tag4")))
            vTagData.AddData(.GetString(.GetOrdinal("Tag5")))

            ' The subitem is named "Tag" because GetLibrarySelectSql finds it by that name and
            ' splits its text on whitespace to rebuild Tag1 to Tag5. Changing the name or the tag
            ' order here breaks row lookups for selection, drag and copy.
            livResult.Items.Add(.GetString(.GetOrdinal("Name"))).SubItems.Add(vTagData.GetAllDataValue).Name = "Tag"

        End With
    End Sub

    Private Sub FormLibrary_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        'フォーム設定の保存
        SaveLibraryFormSetting()

        'クリップメニューフォームをクローズする
        CloseIncrementalSearchForm()

        ' Clears the global reference to this form so it is not reused after closing.
        gFormLibrary = Nothing

    End Sub

    ''' <summary>
    ''' Creates each table and its indexes only if the table is missing, so it can run on every
    ''' Load. The Library primary key spans the name and all five tag columns, so one name may exist
    ''' several times as long as its tag sets differ. The Tag table holds one row per distinct tag
    ''' word.
    ''' </summary>
    Private Sub CreateDatabase()
        If Not gSqlLib.ExistsTable("Library") Then
            ' SQL文を生成
            gSqlLib.ExecuteNonQuery("create table Library (Name text, Tag1 text, Tag2 text, Tag3 text, Tag4 text, Tag5 text, TextData text, primary key (Name,Tag1,Tag2,Tag3,Tag4,Tag5))")
            gSqlLib.ExecuteNonQuery("create index LibraryTag1 on Library(Tag1)")
            gSqlLib.ExecuteNonQuery("create index LibraryTag2 on Library(Tag2)")
            gSqlLib.ExecuteNonQuery("create index LibraryTag3 on Library(Tag3)")
            gSqlLib.ExecuteNonQuery("create index LibraryTag4 on Library(Tag4)")
            gSqlLib.ExecuteNonQuery("create index LibraryTag5 on Library(Tag5)")
        End If

        If Not gSqlLib.ExistsTable("Tag") Then
            ' SQL文を生成
            gSqlLib.ExecuteNonQuery("create table Tag (TagName text, primary key (TagName))")
        End If
    End Sub

    ''' <summary>
    ''' Insert returns False only before it writes anything, so the Commit on that branch commits an
    ''' empty transaction. An exception rolls back any partial Library or Tag writes.
    ''' </summary>
    Private Sub btnInsert_Click(sender As Object, e As EventArgs) Handles btnInsert.Click
        Try
            gSqlLib.BeginTransaction()

            If Insert(txtName.Text, txtTag.Text, txtData.Text) Then
                gSqlLib.Commit()

                mMsg.MessageOut("データを登録しました。", "SBar")

                livResult.Items.Clear()
                Search()
            Else
                gSqlLib.Commit()
            End If
        Catch ex As Exception
            gSqlLib.Rollback()
            mMsg.MessageOut(ex.Message, "Err")
        End Try
    End Sub

    ''' <summary>
    ''' With vOutFile set to Nothing it runs interactively, showing errors through mMsg and focusing
    ''' the offending text box. With vOutFile set it runs in import mode and writes a report line
    ''' that includes the row number vCount. It opens no transaction itself and returns True only
    ''' after the Library row and any new tags have been written.
    ''' </summary>
    Private Function Insert(vName As String, vTag As String, vData As String, Optional vOutFile As FileStreamClass = Nothing, Optional vCount As Integer = 0) As Boolean
        Dim vTagCount As Integer = 0
        Dim vTag1(4) As String
        vTag1(0) = ""
        vTag1(1) = ""
        vTag1(2) = ""
        vTag1(3) = ""
        vTag1(4) = ""
        ' The whitespace-separated tokens fill five slots; a sixth non-empty token makes the count
        ' exceed five, and the tags are refused below. Empty slots stay "". Leading whitespace
        ' yields an empty first token, so " a b" fills the slots "", "a", "b".
        For Each oTag As String In Regex.Split(vTag, "\s+")
            ' Only the sixth token is examined, and the loop then stops. Example: "a b c d e f"
            ' reaches a count of 6 and is refused. "a b c d e " ends with an empty token, so the
            ' count stays at 5 and the tags are accepted.
            If (vTagCount >= 5) Then
                If (oTag <> "") Then vTagCount += 1
                Exit For
            End If
            vTag1(vTagCount) = oTag
            vTagCount += 1
        Next

        'タグの個数が5を超えてる場合はエラー
        If (vTagCount > 5) Then
            If (vOutFile Is Nothing) Then
                mMsg.MessageOut("タグは最大5つまで指定可能です。", "Err")
                txtTag.Focus()
            Else
                vOutFile.WriteLineNow("タグの個数が正しくありません。(" & vCount & "件目 Data = " & vName & " " & vTag & " " & vData & ")")
            End If
            Return False
        End If

        '   タグをソートする
        Array.Sort(vTag1, New CustomComparer)

        'テーブル存在チェック
        Dim vSqlLibrary As New SqlCreateClass(New SqlModuleSQLite)
        Dim vBlock As New SqlBlockClass(vSqlLibrary)
        ' A named block of equality tests joined with "and". It is fetched again by its name to
        ' build the Where clause below.
        With vSqlLibrary.Block("and", "条件")
            .AddOperator("Name", "=", vName)
            .AddOperator("Tag1", "=", vTag1(0))
            .AddOperator("Tag2", "=", vTag1(1))
            .AddOperator("Tag3", "=", vTag1(2))
            .AddOperator("Tag4", "=", vTag1(3))
            .AddOperator("Tag5", "=", vTag1(4))
        End With

        With vSqlLibrary
            .PushItem("count(*)")
            .TableName = "Library"
            .Where = .Block("条件").CreateWhere
            ' This checks the full composite key, the same columns as the primary key, so a
            ' duplicate is reported before any write instead of failing at the insert.
            If gSqlLib.GetRecordCount(.CreateSelect) > 0 Then
                If (vOutFile Is Nothing) Then
                    mMsg.MessageOut(vName & "は既に登録されています。", "Err")
                    txtName.Focus()
                Else
                    vOutFile.WriteLineNow(vName & "は既に登録されています。(" & vCount & "件目 Data = " & vName & " " & vTag & " " & vData & ")")
                End If
                Return False
            End If
        End With

        'ライブラリテーブルへの書き込み
        With gSqlLib
            ' A fresh builder is needed because the previous one still carries the count(*) item
            ' and the Where clause.
            vSqlLibrary = New SqlCreateClass(New SqlModuleSQLite)
            With vSqlLibrary
                .TableName = "Library"
                .PushItemAndValue("Name", vName)
                .PushItemAndValue("Tag1", vTag1(0))
                .PushItemAndValue("Tag2", vTag1(1))
                .PushItemAndValue("Tag3", vTag1(2))
                .PushItemAndValue("Tag4", vTag1(3))
                .PushItemAndValue("Tag5", vTag1(4))
                .PushItemAndValue("TextData", vData)
            End With
            .ExecuteNonQuery(vSqlLibrary.CreateInsert)
        End With

        'タグテーブルへの書き込み
        For i As Integer = 0 To 4
            If vTag1(i) <> "" Then
                'テーブル存在チェック
                vSqlLibrary = New SqlCreateClass(New SqlModuleSQLite)
                vBlock = New SqlBlockClass(vSqlLibrary)
                vBlock.AddOperator("TagName", "=", vTag1(i))

                With vSqlLibrary
                    .PushItem("count(*)")
                    .TableName = "Tag"
                    .Where = vBlock.CreateWhere
                    If gSqlLib.GetRecordCount(.CreateSelect) = 0 Then
                        With gSqlLib
                            vSqlLibrary = New SqlCreateClass(New SqlModuleSQLite)
                            With vSqlLibrary
                                .TableName = "Tag"
                                .PushItemAndValue("TagName", vTag1(i))
                            End With
                            .ExecuteNonQuery(vSqlLibrary.CreateInsert)
                        End With
                    End If
                End With
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Selecting the first item when the list gains focus with nothing selected also raises
    ''' SelectedIndexChanged, which fills the edit boxes.
    ''' </summary>
    Private Sub livResult_GotFocus(sender As Object, e As EventArgs) Handles livResult.GotFocus
        With livResult
            If (.SelectedItems.Count = 0) Then
                If (.Items.Count > 0) Then
                    .Items(0).Selected = True
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Looks the entry up again by its name and tag text and drags its TextData as a string. If no
    ''' row matches, the empty string is dragged. With several matches, the last row read wins.
    ''' </summary>
    Private Sub livResult_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles livResult.ItemDrag
        Try
            Dim vLivResult As ListView = CType(sender, ListView)
            Dim vSqlCmd As String = ""
            Dim vData As String = ""

            '   SQL文を取得
            vSqlCmd = GetLibrarySelectSql(CType(e.Item, ListViewItem))

            '   SQL実行
            With gSqlLib.GetReader(vSqlCmd)
                While .Read
                    vData = .GetString(.GetOrdinal("TextData"))
                End While
                .Close()
            End With

            vLivResult.DoDragDrop(vData, DragDropEffects.All)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub livResult_MouseClick(sender As Object, e As MouseEventArgs) Handles livResult.MouseClick
        Try
            If (e.Button = MouseButtons.Right) Then
                ' Shows the menu at the click point, given in list view coordinates.
                mContextMenu.ContextMenuStrip.Show(livResult, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With several items selected, the SQL for the last one is used. When the selection becomes
    ''' empty, vSqlCmd stays "" and the handler returns without touching the edit boxes.
    ''' </summary>
    Private Sub livResult_SelectedIndexChanged(sender As Object, e As EventArgs) Handles livResult.SelectedIndexChanged
        Try

            Dim vSqlCmd As String = ""
            With livResult
                For Each vItem As ListViewItem In .SelectedItems
                    vSqlCmd = GetLibrarySelectSql(vItem)
                Next
            End With
            If vSqlCmd = "" Then Exit Sub

            'ツリーを生成する
            With gSqlLib.GetReader(vSqlCmd)
                While .Read
                    'タグツリー用のデータクラス
                    Dim vTagData As New DataClass
                    vTagData.AddData(.GetString(.GetOrdinal("Tag1")))
                    vTagData.AddData(.GetString(.GetOrdinal("Tag2")))
                    vTagData.AddData(.GetString(.GetOrdinal("Tag3")))
                    vTagData.AddData(.GetString(.GetOrdinal("Tag4")))
                    vTagData.AddData(.GetString(.GetOrdinal("Tag5")))

                    txtName.Text = .GetString(.GetOrdinal("Name"))
                    ' Trim strips the whitespace at either end of the joined tag text that empty
                    ' tag slots can leave, so the tag box starts with the first real tag.
                    txtTag.Text = Trim(vTagData.GetAllDataValue)
                    txtData.Text = .GetString(.GetOrdinal("TextData"))
                End While
                .Close()
            End With

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：ライブラリデータを取得する
    '　引数：vListViewItem - リストビューの項目
    '　戻値：データ
    '-------------------------------------------------------------------------------
    Private Function GetLibraryData(ByVal vListViewItem As ListViewItem) As String
        ' Returns the TextData of the matching row, or "" when no row matches.
        Dim vReader As Data.SQLite.SQLiteDataReader = gSqlLib.GetReader(GetLibrarySelectSql(vListViewItem))
        Dim vRet As String = ""
        With vReader
            While .Read
                vRet = .GetString(.GetOrdinal("TextData"))
            End While
            .Close()
        End With
        Return vRet

    End Function

    ''' <summary>
    ''' Unlike Insert and Delete, it neither sorts nor limits the tag count: tokens after the fifth
    ''' are ignored. It relies on the "Tag" subitem already listing Tag1 to Tag5 in stored order.
    ''' Example: a subitem "a b" gives Tag1="a", Tag2="b" and an empty string for Tag3 to Tag5.
    ''' </summary>
    Private Function GetLibrarySelectSql(ByVal vListViewItem As ListViewItem) As String
        Dim vTagCount As Integer = 0
        Dim vTag(4) As String
        Dim vName As String = ""
        vTag(0) = ""
        vTag(1) = ""
        vTag(2) = ""
        vTag(3) = ""
        vTag(4) = ""

        With livResult
            With vListViewItem
                vName = .Text
                For Each oTag As String In Regex.Split(.SubItems("Tag").Text, "\s+")
                    If (vTagCount >= 5) Then
                        Exit For
                    End If
                    vTag(vTagCount) = oTag
                    vTagCount += 1
                Next
            End With
        End With

        'テーブル存在チェック
        Dim vSqlLibrary As New SqlCreateClass(New SqlModuleSQLite)
        Dim vBlock As New SqlBlockClass(vSqlLibrary)
        With vSqlLibrary.Block("and", "条件")
            .AddOperator("Name", "=", vName)
            .AddOperator("Tag1", "=", vTag(0))
            .AddOperator("Tag2", "=", vTag(1))
            .AddOperator("Tag3", "=", vTag(2))
            .AddOperator("Tag4", "=", vTag(3))
            .AddOperator("Tag5", "=", vTag(4))
        End With

        With vSqlLibrary
            .PushItem("*")
            .TableName = "Library"
            .Where = .Block("条件").CreateWhere
        End With
        Return vSqlLibrary.CreateSelect
    End Function

    '-------------------------------------------------------------------------------
    '　機能：ライブラリデータを削除する
    '　引数：なし
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try

            If Not CommonLibClass.QuestionBox(txtName.Text & "を削除しますか？") Then
                Exit Sub
            End If

            gSqlLib.BeginTransaction()
            ' Delete returns False only before deleting anything, so committing that branch
            ' changes nothing.
            If Delete() Then
                gSqlLib.Commit()
                mMsg.MessageOut("データ(" & txtName.Text & ")を削除しました。", "SBar")
                livResult.Items.Clear()
                Search()
            Else
                gSqlLib.Commit()
            End If
        Catch ex As Exception
            gSqlLib.Rollback()
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the key from the edit boxes using the same split, five-tag limit and sort as Insert,
    ''' so it addresses the row Insert would have written. It removes only the Library row and
    ''' leaves its tag words in Tag, where they stay until Tag List Optimise.
    ''' </summary>
    Private Function Delete() As Boolean
        Dim vTagCount As Integer = 0
        Dim vTag(4) As String
        vTag(0) = ""
        vTag(1) = ""
        vTag(2) = ""
        vTag(3) = ""
        vTag(4) = ""
        For Each oTag As String In Regex.Split(txtTag.Text, "\s+")
            If (vTagCount >= 5) Then
                If (oTag <> "") Then vTagCount += 1
                Exit For
            End If
            vTag(vTagCount) = oTag
            vTagCount += 1
        Next

        'タグの個数が5を超えてる場合はエラー
        If (vTagCount > 5) Then
            mMsg.MessageOut("タグは最大5つまで指定可能です。", "Err")
            txtTag.Focus()
            Return False
        End If

        '   タグをソートする
        Array.Sort(vTag, New CustomComparer)

        'テーブル存在チェック
        Dim vSqlLibrary As New SqlCreateClass(New SqlModuleSQLite)
        Dim vBlock As New SqlBlockClass(vSqlLibrary)
        With vSqlLibrary.Block("and", "条件")
            .AddOperator("Name", "=", txtName.Text)
            .AddOperator("Tag1", "=", vTag(0))
            .AddOperator("Tag2", "=", vTag(1))
            .AddOperator("Tag3", "=", vTag(2))
            .AddOperator("Tag4", "=", vTag(3))
            .AddOperator("Tag5", "=", vTag(4))
        End With

        With vSqlLibrary
            .PushItem("count(*)")
            .TableName = "Library"
            .Where = .Block("条件").CreateWhere
            If gSqlLib.GetRecordCount(.CreateSelect) = 0 Then
                mMsg.MessageOut("該当データが見つかりません。", "Err")
                txtName.Focus()
                Return False
            End If
        End With

        'ライブラリテーブルからの削除
        With gSqlLib
            ' Reuses the builder whose Where clause was set for the count query above, so the
            ' delete is limited to the same name and five tags.
            .ExecuteNonQuery(vSqlLibrary.CreateDelete)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Delete and Insert share one transaction. If Insert refuses or fails, the rollback restores
    ''' the deleted row. Delete looks the entry up by the current name and tag boxes, so this
    ''' effectively replaces the TextData of the entry whose key is typed in. Edited tags or names
    ''' make Delete report the entry as not found.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Try
            gSqlLib.BeginTransaction()
            If Delete() Then
                If Insert(txtName.Text, txtTag.Text, txtData.Text) Then
                    gSqlLib.Commit()
                    mMsg.MessageOut("データを変更しました。", "SBar")
                    livResult.Items.Clear()
                    Search()
                Else
                    gSqlLib.Rollback()
                End If
            Else
                gSqlLib.Commit()
            End If
        Catch ex As Exception
            gSqlLib.Rollback()
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub LoadLibraryFormSetting()

        ' The form, the splitter and the list view are registered under a group named after the
        ' form. The same registrations are repeated in SaveLibraryFormSetting so that saved and
        ' loaded entries match.
        With mCtrl
            With .Group(Me.Name)
                .AddControlName(Me.Name)
                .AddControlName(SplitContainer1.Name)
                .AddControlName(livResult.Name)
            End With

            With .AddListViewOption(livResult.Name)
                ' Only the list view's header settings are persisted, not its items.
                .HeaderOnly = True
            End With

            .Load(gConfig, Me.Name, Me.Controls)
        End With

    End Sub

    Private Sub SaveLibraryFormSetting()
        ' In the maximized or minimized state nothing is saved, including the menu check states,
        ' so the stored values always come from a normal window.
        If (Me.WindowState = FormWindowState.Maximized) Then Exit Sub
        If (Me.WindowState = FormWindowState.Minimized) Then Exit Sub

        Dim vDataSav As New DataSaveLoadClass

        With mCtrl
            With .Group(Me.Name)
                .AddControlName(Me.Name)
                .AddControlName(SplitContainer1.Name)
                .AddControlName(livResult.Name)
            End With

            With .AddListViewOption(livResult.Name)
                .HeaderOnly = True
            End With

            .Save(gConfig, Me.Name, Me.Controls)
            ' Writes gConfig, now holding this form's settings, to gIniFileName.
            vDataSav.SaveXml(gConfig, gIniFileName)

        End With

    End Sub

    ''' <summary>
    ''' ContextMenu_Click is the handler for every item added by AddCustomMenuOfListViewItem. It
    ''' tells the items apart by their Tag.
    ''' </summary>
    Private Sub CreateContextMenuListView()
        Dim vHandler As New BaseContextMenuClass.dClick(AddressOf ContextMenu_Click)

        If (mContextMenu IsNot Nothing) Then
            mContextMenu.AllClear()
        End If

        mContextMenu = New AppLibraryMenuClass(Me, ImageList1)

        'リストビュー向け汎用メニュー
        mContextMenu.AddCustomMenuOfListViewItem(vHandler)

        '   コンテキストメニューを登録
        livResult.ContextMenuStrip = mContextMenu.ContextMenuStrip

    End Sub

    Private Sub ContextMenu_Click(sender As Object, e As EventArgs)
        Try
            ' sender is used late-bound here, and only an item whose Tag is "Copy" does anything.
            If (sender.tag = "Copy") Then
                Dim vString As New System.Text.StringBuilder
                For Each vItem As ListViewItem In livResult.SelectedItems
                    ' The TextData of all selected entries is concatenated with no separator.
                    vString.Append(GetLibraryData(vItem))
                Next
                ' Clipboard.SetText throws on an empty string, so copying with no selection or
                ' empty data lands in the empty Catch and shows no message.
                Clipboard.SetText(vString.ToString)

                mMsg.MessageOut("データをコピーしました。", "SBar")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtTag_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTag.KeyPress
        Try
            ' Swallowing Enter and Escape keeps the TextBox from processing them. Enter is instead
            ' turned into a Tab in the PreviewKeyDown handler.
            If (e.KeyChar = ChrW(Keys.Enter) OrElse e.KeyChar = ChrW(Keys.Escape)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtTag_KeyUp(sender As Object, e As KeyEventArgs) Handles txtTag.KeyUp
        Try
            Dim vFocusBack As Boolean = True

            If (ImeInput) Then
                HideIncrementalSearchForm()
                Exit Sub
            End If

            ' CommonTextBoxKeyUp decides from the key whether to go on and receives vFocusBack for
            ' ShowIncrementalSearch.
            If Not mFormIncrementalSearch.CommonTextBoxKeyUp(e, vFocusBack) Then Exit Sub

            ' With text selected the popup is hidden rather than offering words.
            If txtTag.SelectionLength > 0 Then
                HideIncrementalSearchForm()
                Exit Sub
            End If


            'インクリメンタルサーチ単語検索
            Dim vDataWord As New DataClass
            ' Every key-up re-reads the whole Tag table. Each tag word becomes its own DataClass
            ' thread with a "Text" value for the popup to match against.
            Dim vSqlTag As New SqlCreateClass(New SqlModuleSQLite)

            With vSqlTag
                .PushItem("*")
                .TableName = "Tag"
                With gSqlLib.GetReader(vSqlTag.CreateSelect)
                    While .Read
                        vDataWord.CreateThread("").AddData(.GetString(.GetOrdinal("TagName")), "Text")
                    End While
                    .Close()
                End With
            End With

            mFormIncrementalSearch.MultiWord = True
            mFormIncrementalSearch.DispWord(vDataWord, sender)
            ' WordTopAdd is cleared for txtTag, while txtSearch sets it to "#". Because the popup
            ' is shared, each handler sets its own value.
            mFormIncrementalSearch.WordTopAdd = ""
            ShowIncrementalSearch(sender, vFocusBack)

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtSearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearch.KeyPress
        Try
            If (e.KeyChar = ChrW(Keys.Enter) OrElse e.KeyChar = ChrW(Keys.Escape)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both txtSearch and txtTag. CommonKeyDownProc gets each key first, and a False result
    ''' ends the handler. Otherwise Enter is sent on as Tab to move to the next control.
    ''' </summary>
    Private Sub txtTag_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtSearch.PreviewKeyDown, txtTag.PreviewKeyDown
        Try
            If Not mFormIncrementalSearch.CommonKeyDownProc(e.KeyCode) Then
                Exit Sub
            End If

            If (e.KeyCode = Keys.Enter) Then
                SendKeys.Send("{TAB}")
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtName.KeyPress
        Try
            If (e.KeyChar = ChrW(Keys.Enter) OrElse e.KeyChar = ChrW(Keys.Escape)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtName_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtName.PreviewKeyDown
        Try
            If (e.KeyCode = Keys.Enter) Then
                SendKeys.Send("{TAB}")
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyUp
        Try

            ' The scan starts at the character just before the caret. With the caret at position 0
            ' it starts at -1, the loop is skipped, and the popup is hidden.
            Dim vUnicodePoint As Integer = txtSearch.SelectionStart - 1
            Dim vTagInput As Boolean = False

            If (ImeInput) Then
                HideIncrementalSearchForm()
                Exit Sub
            End If

            '#タグのインクリメンタルサーチの為、カーソル位置から#を探す
            While (vUnicodePoint >= 0)
                If (txtSearch.Text.Length >= vUnicodePoint + 1) Then
                    If (txtSearch.Text.Substring(vUnicodePoint, 1) = "#") Then
                        vTagInput = True
                    ElseIf (txtSearch.Text.Substring(vUnicodePoint, 1) = " ") Then
                        Exit While
                    End If
                End If
                vUnicodePoint -= 1
            End While

            If Not vTagInput Then
                HideIncrementalSearchForm()
                Exit Sub
            End If

            If txtSearch.SelectionLength > 0 Then
                HideIncrementalSearchForm()
                Exit Sub
            End If

            Dim vFocusBack As Boolean = True
            If Not mFormIncrementalSearch.CommonTextBoxKeyUp(e, vFocusBack) Then Exit Sub

            'インクリメンタルサーチ単語検索
            Dim vDataWord As New DataClass
            Dim vSqlTag As New SqlCreateClass(New SqlModuleSQLite)

            With vSqlTag
                .PushItem("*")
                .TableName = "Tag"
                With gSqlLib.GetReader(vSqlTag.CreateSelect)
                    While .Read
                        vDataWord.CreateThread("").AddData(.GetString(.GetOrdinal("TagName")), "Text")
                    End While
                    .Close()
                End With
            End With

            mFormIncrementalSearch.MultiWord = True
            ' The "#" marker is set both as the word prefix and as the DispWord argument, matching
            ' the "#tag" syntax this handler detects.
            mFormIncrementalSearch.WordTopAdd = "#"
            mFormIncrementalSearch.DispWord(vDataWord, sender, "#")
            ShowIncrementalSearch(sender, vFocusBack)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every text change clears the list and reruns the search, so results follow the search box as
    ''' the user types.
    ''' </summary>
    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Try
            livResult.Items.Clear()
            Search()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the Tag row with exactly this name. It is called only from
    ''' mnuTagListOptimise_Click_1, inside its transaction.
    ''' </summary>
    Private Sub DeleteTag(ByVal vTag As String)
        'タグテーブルからの削除
        Dim vBlock As SqlBlockClass
        Dim vSqlTag As New SqlCreateClass(New SqlModuleSQLite)

        vBlock = New SqlBlockClass(vSqlTag)
        vSqlTag.Block("and", "条件").AddOperator("TagName", "=", vTag)
        vSqlTag.TableName = "Tag"
        vSqlTag.Where = vSqlTag.Block("条件").CreateWhere
        gSqlLib.ExecuteNonQuery(vSqlTag.CreateDelete)

    End Sub

    ''' <summary>
    ''' The conditions are joined with "or", so a tag counts as used if any Library row holds it in
    ''' any of the five slots.
    ''' </summary>
    Private Function ExistsTag(vTag As String) As Boolean
        '使われてるまだキーが存在するかチェック
        Dim vSqlCmd As New SqlCreateClass(New SqlModuleSQLite)
        Dim vBlock As New SqlBlockClass(vSqlCmd)

        With vSqlCmd.Block("or", "条件")
            .AddOperator("Tag1", "=", vTag)
            .AddOperator("Tag2", "=", vTag)
            .AddOperator("Tag3", "=", vTag)
            .AddOperator("Tag4", "=", vTag)
            .AddOperator("Tag5", "=", vTag)
        End With

        With vSqlCmd
            .PushItem("count(*)")
            .TableName = "Library"
            .Where = .Block("条件").CreateWhere
            If (gSqlLib.GetRecordCount(.CreateSelect) = 0) Then
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Places the popup just below the control's top-left corner in screen coordinates and keeps it
    ''' above other windows. When vFocusBack is True the control must be a TextBox, because of the
    ''' casts. Its caret and selection are saved, focus is returned to it, and both are restored.
    ''' </summary>
    Public Sub ShowIncrementalSearch(ByVal vControl As Control, ByVal vFocusBack As Boolean)
        Dim vPoint As Point = vControl.ClientRectangle.Location
        Dim vScrPoint As Point = vControl.PointToScreen(vPoint)

        mFormIncrementalSearch.Show()
        vScrPoint.Y = vScrPoint.Y + vControl.Height
        mFormIncrementalSearch.Location = vScrPoint
        mFormIncrementalSearch.TopMost = True

        If (vFocusBack) Then
            Dim vSelectionStart As Integer = CType(vControl, Windows.Forms.TextBox).SelectionStart
            Dim vSelectionLength As Integer = CType(vControl, Windows.Forms.TextBox).SelectionLength

            vControl.Focus()
            CType(vControl, Windows.Forms.TextBox).SelectionStart = vSelectionStart
            CType(vControl, Windows.Forms.TextBox).SelectionLength = vSelectionLength
        End If
    End Sub

    Public Sub HideIncrementalSearchForm()
        ' Checking for Nothing covers calls made after the Disposed handler has released the
        ' popup.
        If (mFormIncrementalSearch IsNot Nothing) Then
            If (mFormIncrementalSearch.Visible) Then
                mFormIncrementalSearch.Hide()
            End If
        End If
    End Sub

    Public Sub CloseIncrementalSearchForm()
        If (mFormIncrementalSearch IsNot Nothing) Then
            mFormIncrementalSearch.Close()
        End If
    End Sub

    ''' <summary>
    ''' The report file name comes from the CSV path, with ".csv" replaced case-insensitively by
    ''' "_report.txt". It is then passed through FileSystemClass.CreateFileName together with its
    ''' folder. Insert is called here without BeginTransaction. A failed row is written to the
    ''' report and the loop moves on to the next row.
    ''' </summary>
    Private Sub mnuImport_Click(sender As Object, e As EventArgs) Handles mnuImport.Click

        Dim vOutFile As FileStreamClass = Nothing

        Try
            Dim vOpenFileDialog As New OpenFileDialog()
            Dim vOutputFileName As String
            Dim vReportFileName As String
            Dim i, j As Integer

            vOpenFileDialog.FileName = ""
            vOpenFileDialog.Filter = "CSVファイル(*.csv)|*.csv"
            vOpenFileDialog.FilterIndex = 1
            vOpenFileDialog.Title = "開くファイルを選択してください"
            vOpenFileDialog.RestoreDirectory = True
            vOpenFileDialog.CheckFileExists = True
            vOpenFileDialog.CheckPathExists = True

            If vOpenFileDialog.ShowDialog() = DialogResult.OK Then
                'エラーレポートファイルの存在するフォルダを指定
                vReportFileName = Regex.Replace(vOpenFileDialog.FileName, "\.csv", "_report.txt", RegexOptions.IgnoreCase)
                vOutputFileName = Path.GetDirectoryName(vReportFileName) & "\" & _
                    FileSystemClass.CreateFileName(Path.GetFileName(vReportFileName), Path.GetDirectoryName(vReportFileName))
                vOutFile = New FileStreamClass(vOutputFileName, True)
                i = 0
                j = 0


                Dim vFile As New FileStreamClass
                vFile.ReadCsv(vOpenFileDialog.FileName)
                For Each vLine As Array In vFile.Data
                    j += 1
                    ' A row must have exactly seven fields in this order: name, five tags and
                    ' data, which is the same layout mnuExport_Click writes.
                    If (vLine.Length = 7) Then
                        ' Empty tag fields leave runs of spaces that Trim and the whitespace split
                        ' inside Insert absorb. Example: the fields "a", "", "b", "", "" join to
                        ' "a  b  ", which Trim turns into "a  b" and Insert splits into the tags
                        ' "a" and "b".
                        Dim vTagLine As String = vLine(1) & " " & vLine(2) & " " & vLine(3) & " " & vLine(4) & " " & vLine(5)
                        Try
                            If Insert(vLine(0), Trim(vTagLine), vLine(6), vOutFile, j) Then
                                i += 1
                            End If
                        Catch ex As Exception
                            Dim vData As New DataClass
                            For Each vDataBuf In vLine
                                vData.AddData(vDataBuf)
                            Next
                            vOutFile.WriteLineNow(ex.Message _
                                                  & "(" & j & "件目 Data = " & vData.GetAllDataValue(",") & ")")
                        End Try
                    Else
                        Dim vData As New DataClass
                        For Each vDataBuf In vLine
                            vData.AddData(vDataBuf)
                        Next
                        vOutFile.WriteLineNow("フィールドの個数が正しくありません。" _
                                              & "(" & j & "件目 Data = " & vData.GetAllDataValue(",") & ")")
                    End If
                Next
                vOutFile.Dispose()

                ' j counts the rows read and i the rows inserted. When they match, no report lines
                ' were written and the report file is deleted.
                If (j = i) Then
                    '   結果件数とエラーレポートファイルの件数が一致していればデリートする
                    FileSystemClass.DeleteFile(vOutputFileName, 5)
                    mMsg.MessageOut(i & "件のデータのインポートが完了しました。" & Environment.NewLine _
                                    & "すべてのデータが正常に処理できました。", "Info")
                Else
                    mMsg.MessageOut(i & "件のデータのインポートが完了しました。" & Environment.NewLine _
                                    & j - i & "件のデータがインポートできませんでした。" & Environment.NewLine _
                                    & "エラーレポートを出力しました。" & Environment.NewLine _
                                    & "(" & vOutputFileName & ")", "Info")
                End If

            End If

        Catch ex As Exception
            If vOutFile IsNot Nothing Then
                vOutFile.Dispose()
            End If
            ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Every Library row is written ordered by Name, with the seven columns in the order that the
    ''' importer expects.
    ''' </summary>
    Private Sub mnuExport_Click(sender As Object, e As EventArgs) Handles mnuExport.Click
        Dim vFile As New FileStreamClass
        Try
            Dim vSaveFileDialog As New SaveFileDialog()
            Dim i As Integer = 0 'カウント用
            vSaveFileDialog.FileName = FileSystemClass.GetSpecialFolder(Environment.SpecialFolder.DesktopDirectory) + "\Export.csv"
            vSaveFileDialog.Filter = "CSVファイル(*.csv)|*.csv"
            vSaveFileDialog.FilterIndex = 1
            vSaveFileDialog.Title = "保存先のファイルを選択してください"
            vSaveFileDialog.RestoreDirectory = True
            vSaveFileDialog.OverwritePrompt = True
            vSaveFileDialog.CheckPathExists = True

            If vSaveFileDialog.ShowDialog() = DialogResult.OK Then
                vFile = New FileStreamClass(vSaveFileDialog.FileName, False)

                'ライブラリテーブルの取得
                Dim vSqlLibrary As New SqlCreateClass(New SqlModuleSQLite)
                Dim vBlock As New SqlBlockClass(vSqlLibrary)
                With vSqlLibrary
                    .PushItem("Name")
                    .PushItem("Tag1")
                    .PushItem("Tag2")
                    .PushItem("Tag3")
                    .PushItem("Tag4")
                    .PushItem("Tag5")
                    .PushItem("TextData")
                    .TableName = "Library"
                    .OtherOption = "order by Name"
                End With

                With gSqlLib.GetReader(vSqlLibrary.CreateSelect)
                    While .Read
                        Dim vData As New DataClass
                        ' Each field is wrapped in double quotes with embedded quotes doubled, so
                        ' the value ab"c is written as "ab""c".
                        vData.AddData("""" & .GetString(.GetOrdinal("Name")).Replace("""", """""") & """")
                        vData.AddData("""" & .GetString(.GetOrdinal("Tag1")).Replace("""", """""") & """")
                        vData.AddData("""" & .GetString(.GetOrdinal("Tag2")).Replace("""", """""") & """")
                        vData.AddData("""" & .GetString(.GetOrdinal("Tag3")).Replace("""", """""") & """")
                        vData.AddData("""" & .GetString(.GetOrdinal("Tag4")).Replace("""", """""") & """")
                        vData.AddData("""" & .GetString(.GetOrdinal("Tag5")).Replace("""", """""") & """")
                        vData.AddData("""" & .GetString(.GetOrdinal("TextData")).Replace("""", """""") & """")
                        vFile.WriteLineNow(vData.GetAllDataValue(","))
                        i += 1 'カウントするやーつ
                    End While
                    .Close()
                End With
                vFile.Dispose()
                mMsg.MessageOut(i & "件のデータのエクスポートが完了しました。" & Environment.NewLine _
                                    & "以下のファイルに出力しました。" & Environment.NewLine _
                                    & vSaveFileDialog.FileName, "Info")
            End If
        Catch ex As Exception
            If vFile IsNot Nothing Then
                vFile.Dispose()
            End If
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuFullTextSearch_Click(sender As Object, e As EventArgs) Handles mnuFullTextSearch.Click
        ' Toggling a search option does not rerun the search. The new state takes effect at the
        ' next Search call.
        mnuFullTextSearch.Checked = Not mnuFullTextSearch.Checked
    End Sub

    Private Sub mnuPerfectMatch_Click(sender As Object, e As EventArgs) Handles mnuPerfectMatch.Click
        mnuPerfectMatch.Checked = Not mnuPerfectMatch.Checked
    End Sub

    Private Sub mnuWithOutMarkupTree_Click(sender As Object, e As EventArgs) Handles mnuWithOutMarkupTree.Click
        mnuWithOutMarkupTree.Checked = Not mnuWithOutMarkupTree.Checked
    End Sub

    ''' <summary>
    ''' A menu is checked only when its stored value is exactly "True", which is what CStr writes in
    ''' mCtrl_eCustomSave. A missing entry leaves the menu's current state unchanged.
    ''' </summary>
    Private Sub mCtrl_eCustomLoad(vCtrlSaveLoad As CtrlSaveLoadClass, vData As DataClass, vGroupName As String, vContainer As Control.ControlCollection) Handles mCtrl.eCustomLoad
        With vData
            If (.Exists("mnuFullTextSearch")) Then
                If (.Thread("mnuFullTextSearch").DataValue("Checked") = "True") Then
                    mnuFullTextSearch.Checked = True
                Else
                    mnuFullTextSearch.Checked = False
                End If
            End If
            If (.Exists("mnuPerfectMatch")) Then
                If (.Thread("mnuPerfectMatch").DataValue("Checked") = "True") Then
                    mnuPerfectMatch.Checked = True
                Else
                    mnuPerfectMatch.Checked = False
                End If
            End If
            If (.Exists("mnuWithOutMarkupTree")) Then
                If (.Thread("mnuWithOutMarkupTree").DataValue("Checked") = "True") Then
                    mnuWithOutMarkupTree.Checked = True
                Else
                    mnuWithOutMarkupTree.Checked = False
                End If
            End If

        End With
    End Sub


    ''' <summary>
    ''' One thread per menu, each holding its Checked state under the name "Checked" that
    ''' mCtrl_eCustomLoad reads back.
    ''' </summary>
    Private Sub mCtrl_eCustomSave(vCtrlSaveLoad As CtrlSaveLoadClass, vData As DataClass, vGroupName As String, vContainer As Control.ControlCollection) Handles mCtrl.eCustomSave
        With vData
            .CreateThread("mnuFullTextSearch").AddData(CStr(mnuFullTextSearch.Checked), "Checked")
            .CreateThread("mnuPerfectMatch").AddData(CStr(mnuPerfectMatch.Checked), "Checked")
            .CreateThread("mnuWithOutMarkupTree").AddData(CStr(mnuWithOutMarkupTree.Checked), "Checked")
        End With
    End Sub

    Private Sub mnuAllDataDelete_Click(sender As Object, e As EventArgs) Handles mnuAllDataDelete.Click
        Dim vSqlLibrary As SqlCreateClass

        Try
            If Not CommonLibClass.QuestionBox("登録されているデータを全て削除します。" & Environment.NewLine _
                                                & "インクリメンタルサーチで表示される単語も削除されます。" & Environment.NewLine _
                                                & "よろしいですか？") Then
                Exit Sub
            End If

            ' No Where clause is set, so every Library row and every Tag row, whose words the
            ' incremental search shows, is deleted. This runs outside a transaction.
            vSqlLibrary = New SqlCreateClass(New SqlModuleSQLite)
            vSqlLibrary.TableName = "Library"
            gSqlLib.ExecuteNonQuery(vSqlLibrary.CreateDelete)
            vSqlLibrary.TableName = "Tag"
            gSqlLib.ExecuteNonQuery(vSqlLibrary.CreateDelete)

            ' The list is refreshed, so it now shows the result of searching an empty library.
            livResult.Items.Clear()
            Search()

            mMsg.MessageOut("データの削除が完了しました。", "Info")

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unused tag names are collected first and deleted afterwards. ExistsTag runs its own query
    ''' while the Tag reader is still open, and the deletes wait until that reader is closed. All
    ''' deletions share one transaction, so an error removes none of them.
    ''' </summary>
    Private Sub mnuTagListOptimise_Click_1(sender As Object, e As EventArgs) Handles mnuTagListOptimise.Click
        Try
            If Not CommonLibClass.QuestionBox("未使用タグを削除します。よろしいですか？") Then
                Exit Sub
            End If

            Dim vDelTagList As New ArrayList
            Dim vSqlLibrary As New SqlCreateClass(New SqlModuleSQLite)
            With vSqlLibrary
                .PushItem("*")
                .TableName = "Tag"
                With gSqlLib.GetReader(vSqlLibrary.CreateSelect)
                    While .Read
                        If Not ExistsTag(.GetString(.GetOrdinal("TagName"))) Then
                            vDelTagList.Add(.GetString(.GetOrdinal("TagName")))
                        End If
                    End While
                    .Close()
                End With
            End With
            vSqlLibrary = Nothing

            gSqlLib.BeginTransaction()
            For Each vTag As String In vDelTagList
                DeleteTag(vTag)
            Next
            gSqlLib.Commit()

            mMsg.MessageOut("未使用タグを削除しました。", "Info")

        Catch ex As Exception
            gSqlLib.Rollback()
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the edit boxes are cleared. The list view and its selection stay as they are.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtName.Text = ""
        txtTag.Text = ""
        txtData.Text = ""
    End Sub

End Class
