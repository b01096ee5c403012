' Runs the CSS property grid, whose rows hold a property name in column 0, a value in column 1 and
' a commented flag in column 2. Mouse clicks build a cell or row context menu, and its clicks all
' route through PropertyContextMenuClick to copy, cut, insert, paste, delete or pick a color.
' Clipboard text is parsed by the CSS parser into DataClass nodes and written back into rows.
' Dropped images become background rows, and typing in the name column drives the incremental
' search form. Shared state is the last clicked cell, the current menu and the text box whose key
' handlers are attached.
Imports MarkupTreeLib.BelvoRo.VB
Imports MarkupTreeLib.BelvoRo.VB.CommonLibClass

Public Class AppCssPropertyClass
    Inherits AppBasePropertyClass

    ''' <summary>
    ''' The current context menu, rebuilt on every cell or row-header menu request; the previous one
    ''' is cleared first.
    ''' </summary>
    Dim mPropertyContextMenu As AppCssPropertyMenuClass
    ''' <summary>
    ''' The click delegate is kept in a field and reassigned before each menu is built, so every
    ''' menu item reports to PropertyContextMenuClick.
    ''' </summary>
    Dim mPropertyContextMenuClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick

    'コンストラクタ
    Public Sub New(ByRef vForm As FormMarkupMain, ByRef vGridProperty As DataGridView, ByRef vFormIncrementalSearch As FormIncrementalSearch, vCssApp As AppCssApplicationClass)
        ' The handlers are attached only after the base constructor has run, because
        ' GridPropertyAddHandler works on mGridProperty.
        MyBase.New(vForm, vGridProperty, vFormIncrementalSearch, vCssApp)
        GridPropertyAddHandler(mGridProperty)
    End Sub

    ''' <summary>
    ''' While a cell is being edited, a click outside every cell ends the edit, and any other click
    ''' just returns. Without an edit, the hit type chooses between the row-header menu and the cell
    ''' menu.
    ''' </summary>
    Public Overrides Sub MouseDown(sender As Object, e As MouseEventArgs)
        Try
            Dim vGridView As DataGridView = sender

            If Not vGridView.EditingControl Is Nothing Then
                Dim mHitTest As DataGridView.HitTestInfo = vGridView.HitTest(e.X, e.Y)

                If mHitTest.Type = DataGridViewHitTestType.None Then
                    'セルの編集を終了
                    mGridProperty.EndEdit()
                End If
                ' This also returns for clicks on cells during an edit, so no menu is rebuilt and
                ' the selection is not changed mid-edit.
                Exit Sub
            End If

            Dim mHitTest2 As DataGridView.HitTestInfo = vGridView.HitTest(e.X, e.Y)
            Select Case mHitTest2.Type
                Case DataGridViewHitTestType.None
                    'Cell外をクリックした場合
                    If mGridProperty.SelectedCells.Count > 0 Then
                        ' When the first selected cell's whole row is selected, the click is
                        ' treated as acting on rows, so Cut, Copy and Delete apply to whole lines.
                        If mGridProperty.SelectedCells.Count > 0 AndAlso mGridProperty.Rows(mGridProperty.SelectedCells(0).RowIndex).Selected Then
                            CreateRowHeaderMenu(e, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
                        Else
                            ' A click on empty grid space reuses the first selected cell's
                            ' position, since the hit test carries no row or column there.
                            CreateCellMenu(e, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
                        End If
                    End If
                Case DataGridViewHitTestType.Cell
                    'セルをクリックした場合
                    If mGridProperty.SelectedCells.Count > 0 AndAlso mGridProperty.Rows(mGridProperty.SelectedCells(0).RowIndex).Selected Then
                        CreateRowHeaderMenu(e, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
                    Else
                        ' Here the hit position is used rather than the selection, so the menu
                        ' targets the cell actually clicked.
                        CreateCellMenu(e, mHitTest2.ColumnIndex, mHitTest2.RowIndex)
                    End If
                Case DataGridViewHitTestType.RowHeader
                    'ヘッダー行をクリックした場合
                    CreateRowHeaderMenu(e, mHitTest2.ColumnIndex, mHitTest2.RowIndex)
            End Select
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and attaches the cell menu for any button, but shows it only on a right click; the
    ''' stored position is what ColorSelect reads later.
    ''' </summary>
    Public Overrides Sub CreateCellMenu(e As MouseEventArgs, vColumnIndex As Integer, vRowIndex As Integer)
        'クリック位置を保存する
        mClickColumnIndex = vColumnIndex
        ' The position is saved before any early exit, so even a click that opens no menu updates
        ' the target of the color picker.
        mClickRowIndex = vRowIndex

        If Not e Is Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
            With mGridProperty
                If Not .EditingControl Is Nothing Then
                    ' Right-clicking the very cell being edited returns at once, leaving the edit
                    ' and the grid's menu as they were.
                    If .CurrentCell.ColumnIndex = vColumnIndex And .CurrentCell.RowIndex = vRowIndex Then
                        Exit Sub
                    End If
                    '右クリックでフォーカスが移動する場合は編集を終了
                    .EndEdit()
                End If
            End With
        End If
        ' The old strip is detached first, so a column outside 0 to 2 leaves the grid with no
        ' context menu.
        mGridProperty.ContextMenuStrip = Nothing
        If vColumnIndex = 0 Or vColumnIndex = 2 Then
            ' Columns 0 and 2 pass False to the cell menu, while only column 1 passes True.
            CreatePropertyContextMenuOfCell(vColumnIndex, vRowIndex, False)
            If Not e Is Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
                If Not mPropertyContextMenu Is Nothing Then
                    mPropertyContextMenu.ContextMenuStrip.Show(mGridProperty, e.Location)
                End If
            End If
        ElseIf vColumnIndex = 1 Then
            CreatePropertyContextMenuOfCell(vColumnIndex, vRowIndex, True)
            If Not e Is Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
                If Not mPropertyContextMenu Is Nothing Then
                    mPropertyContextMenu.ContextMenuStrip.Show(mGridProperty, e.Location)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the row menu and selects the row, then ends any edit before showing the menu on a
    ''' right click.
    ''' </summary>
    Public Overrides Sub CreateRowHeaderMenu(e As MouseEventArgs, vColumnIndex As Integer, vRowIndex As Integer)
        CreatePropertyContextMenu(vColumnIndex, vRowIndex)
        If Not e Is Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
            'セルの編集を終了する
            With mGridProperty
                If Not .EditingControl Is Nothing Then
                    .EndEdit()
                End If
            End With
            If Not mPropertyContextMenu Is Nothing Then
                mPropertyContextMenu.ContextMenuStrip.Show(mGridProperty, e.Location)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped file is used. A jpg, gif or png, in any letter case, becomes a new
    ''' uncommented row "background: url(relative path) no-repeat".
    ''' </summary>
    Public Overrides Sub DragDrop(sender As Object, e As DragEventArgs)
        Try
            '配列が返るので単一の時一番目を取得
            Dim vFileNames() As String = e.Data.GetData(DataFormats.FileDrop, False)
            ' An empty drop array ends here without changing the grid.
            If vFileNames.Length < 1 Then
                Exit Sub
            End If
            '一番目のファイルをフルパス取得(ファイルパスに~を含んでいるとサムネイルが表示されない)
            Dim vFileName As String = IO.Path.GetFullPath(vFileNames(0))
            '入力はjpg,gif,pngだけ
            If IO.Path.GetExtension(vFileName).ToUpper = ".JPG" Or _
                IO.Path.GetExtension(vFileName).ToUpper = ".GIF" Or _
                IO.Path.GetExtension(vFileName).ToUpper = ".PNG" Then
                ' The row goes just above the last grid row; for example, with 3 rows vCount is 3
                ' and the new row lands at index 2.
                Dim vCount = mGridProperty.Rows.Count
                mGridProperty.Rows.Insert(vCount - 1, 1)
                mGridProperty.Rows(vCount - 1).Cells(0).Value = "background"
                ' The path is made relative to the open document's path, so the url stays valid
                ' next to that file.
                mGridProperty.Rows(vCount - 1).Cells(1).Value = "url(" & GetRelativePath(vFileName, mApp.OpenFilePath) & ") no-repeat"
                mGridProperty.Rows(vCount - 1).Cells(2).Value = False
                mGridProperty.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces any previous menu with a fresh row menu for vRowIndex. If that row is already
    ''' selected, a multi-row selection is kept; otherwise only that row is selected.
    ''' </summary>
    Private Sub CreatePropertyContextMenu(ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer)
        mPropertyContextMenuClick = AddressOf PropertyContextMenuClick
        If Not mPropertyContextMenu Is Nothing Then
            mGridProperty.ContextMenuStrip = Nothing
            mPropertyContextMenu.AllClear()
        End If
        mPropertyContextMenu = New AppCssPropertyMenuClass(mForm, vRowIndex)
        mPropertyContextMenu.AddCustomMenu(mPropertyContextMenuClick)

        'カーソルがあるセルを選択する
        If mGridProperty.Rows(vRowIndex).Selected = False Then
            mGridProperty.ClearSelection()
            mGridProperty.Rows(vRowIndex).Selected = True
        End If
        ' The strip is attached to the grid last, after the selection is settled.
        mGridProperty.ContextMenuStrip = mPropertyContextMenu.ContextMenuStrip
    End Sub

    ''' <summary>
    ''' Same sequence as CreatePropertyContextMenu, but it selects a single cell and passes vValue
    ''' on to the menu.
    ''' </summary>
    Private Sub CreatePropertyContextMenuOfCell(ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer, vValue As Boolean)
        mPropertyContextMenuClick = AddressOf PropertyContextMenuClick
        If Not mPropertyContextMenu Is Nothing Then
            mGridProperty.ContextMenuStrip = Nothing
            mPropertyContextMenu.AllClear()
        End If
        mPropertyContextMenu = New AppCssPropertyMenuClass(mForm, vRowIndex)
        mPropertyContextMenu.AddCustomMenuOfCell(mPropertyContextMenuClick, vValue)

        'カーソルがあるセルを選択する
        If mGridProperty(vColumnIndex, vRowIndex).Selected = False Then
            mGridProperty.ClearSelection()
            mGridProperty(vColumnIndex, vRowIndex).Selected = True
        End If
        mGridProperty.ContextMenuStrip = mPropertyContextMenu.ContextMenuStrip
    End Sub

    ''' <summary>プロパティ・メニuーのクリックイベント</summary>
    Private Sub PropertyContextMenuClick(sender As Object, e As EventArgs)
        Try
            ' The pending edit is committed first, so copy, cut and paste work on the values as
            ' typed.
            mGridProperty.EndEdit()
            ' The menu item's Tag string picks the action; a tag that matches no branch only
            ' triggers the resize below.
            Dim vTag = sender.tag

            If vTag = "Cut" Then
                'Cut
                TagAttributeCopy()
                ' Removal runs only when the grid has more than one row, so the last row is never
                ' removed.
                If mGridProperty.Rows.Count > 1 Then
                    With mGridProperty
                        For Each vRow As DataGridViewRow In .SelectedRows
                            mGridProperty.Rows.Remove(vRow)
                        Next
                    End With
                End If
            ElseIf vTag = "Copy" Then
                'Copy
                TagAttributeCopy()
            ElseIf vTag = "Insert" Then
                ' The clipboard text is wrapped in a dummy rule with braces, so the CSS parser
                ' reads its declarations as one rule's properties.
                TagAttributeInsert("xxx {" & Clipboard.GetText() & "}", 0)
            ElseIf vTag = "InsertSpace" Then
                'Insert Space Line
                InsertSpaceLine()

            ElseIf vTag = "Paste" Then
                ' Paste overwrites rows from the target index on, whereas Insert first opens new
                ' rows there.
                TagAttributePaste("xxx {" & Clipboard.GetText() & "}", 0)
            ElseIf vTag = "Delete" Then
                'Delete
                'レイアウトを戻す
                mGridProperty.FirstDisplayedScrollingColumnIndex = 0
                If mGridProperty.Rows.Count > 1 Then
                    With mGridProperty
                        For Each vRow As DataGridViewRow In .SelectedRows
                            mGridProperty.Rows.Remove(vRow)
                        Next
                    End With
                End If
            ElseIf vTag = "CellCut" Then
                'Cell Menu Cut
                CellEdit(enumEditMode.eCut)
            ElseIf vTag = "CellCopy" Then
                'Cell Menu Copy
                CellEdit(enumEditMode.eCopy)
            ElseIf vTag = "CellPaste" Then
                'Cell Menu Paste
                CellPaste()
            ElseIf vTag = "CellDelete" Then
                'Cell Menu Delete
                'レイアウトを戻す
                mGridProperty.FirstDisplayedScrollingColumnIndex = 0
                CellEdit(enumEditMode.eDelete)
            ElseIf vTag = "ColorPicker" Then
                'Cell MenuColorPicker
                ColorSelect()
            End If
            'サイズを再設定
            With mGridProperty
                ' Runs after every action, so added or shortened values resize their columns and
                ' rows.
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
                .Refresh()
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>選択されたカラーを選択されたセルに設定する</summary>
    Private Sub ColorSelect()
        Dim vText As String

        vText = ""
        If Not mGridProperty(mClickColumnIndex, mClickRowIndex).Value Is Nothing Then
            vText = GetStringWithRegEx(mGridProperty(mClickColumnIndex, mClickRowIndex).Value, "(#[0-9A-Fa-f]{6})", Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If
        vText = mApp.ShowColorDialog(vText, gConfig, mForm)
        ' A cancelled dialog returns "" and leaves the cells unchanged.
        If vText = "" Then
            Exit Sub
        End If

        ' Only column 1 cells change; selected name or flag cells are skipped.
        For Each vCell As DataGridViewCell In mGridProperty.SelectedCells
            '選択したセルがPropertyValueかどうか調べる
            If vCell.ColumnIndex = 1 Then
                Dim vProperty As String
                If vCell.Value Is Nothing Then
                    vProperty = ""
                Else
                    vProperty = vCell.Value
                End If
                vProperty = GetStringWithRegEx(vProperty, "(#[0-9A-Fa-f]{6})", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If vProperty = "" Then
                    ' A value with no hex color gets the color appended. For example, "1px solid"
                    ' becomes "1px solid #00ff00", and an empty cell becomes just "#00ff00".
                    If vCell.Value = "" Then
                        vProperty = vText
                    Else
                        vProperty = vCell.Value & " " & vText
                    End If
                Else
                    ' A value that already has a hex color has every #RRGGBB in it replaced. For
                    ' example, "#ff0000 url(a.png)" becomes "#00ff00 url(a.png)".
                    vProperty = System.Text.RegularExpressions.Regex.Replace(vCell.Value, "(#[0-9A-Fa-f]{6})", vText)
                End If
                If vProperty <> "" Then
                    vCell.Value = vProperty
                End If
            End If
        Next
    End Sub

    Private Sub TagAttributeCopy()
        With mGridProperty
            Dim vClipBoard As New DataClass
            For Each vRow As DataGridViewRow In .SelectedRows
                If vRow.Cells(2).Value = True Then
                    'コメント
                    vClipBoard.AddData("/* " & vRow.Cells(0).Value & ":" & vRow.Cells(1).Value & "; */", vRow.Index)
                Else
                    vClipBoard.AddData(vRow.Cells(0).Value & ":" & vRow.Cells(1).Value & ";", vRow.Index)
                End If
            Next
            vClipBoard.Sort()

            Clipboard.SetText(vClipBoard.GetAllDataValue(vbCrLf) & vbCrLf)
        End With
    End Sub

    ''' <summary>
    ''' Parses vText and inserts one new row for each declaration found, both plain and commented
    ''' ones, at the target index. It returns the index just past the last row filled.
    ''' </summary>
    Private Function TagAttributeInsert(ByVal vText As String, ByVal vIndex As Integer, Optional ByVal vComment As Boolean = False) As Integer
        Dim vSelectIndex As Integer = 0

        ' With nothing selected there is no target, so 0 is returned and the grid is untouched.
        If SelectedRows().Count = 0 Then
            Return vSelectIndex
        End If
        Dim vParentData As DataClass = GetProperty(vText)
        ' Only the parsed node at path Top\2 is used; if the parse has no such node, nothing is
        ' inserted and 0 is returned.
        If vParentData.ExistsOfPath("Top\2") Then
            Dim vData As DataClass = vParentData.ThreadOfPath("Top\2")

            ' An index of 0 means "use the selection", and the smallest selected row index becomes
            ' the target. For example, with rows 3 and 5 selected the rows go in at 3. Both menu
            ' calls pass 0.
            If vIndex = 0 Then
                'Ctrl + Vによる入力				
                vSelectIndex = 999999			'ダミー値をセットして、最も小さな値を取得する
                For Each vRow As DataGridViewRow In SelectedRows()
                    If vSelectIndex > vRow.Index Then
                        vSelectIndex = vRow.Index
                    End If
                Next
            Else
                'コンテキスト・メニュよっる入力
                vSelectIndex = vIndex
            End If

            If GetPropertyCount(vData.Thread("Property")) > 0 Then
                ' All rows are opened in one step before filling, using the same count of plain
                ' and commented declarations. Then SetPropertyComment finds rows already present
                ' and does not insert more.
                mGridProperty.Rows.Insert(vSelectIndex, GetPropertyCount(vData.Thread("Property")))
            End If

            With vData.Thread("Property")
                For Each vKey As String In .Key
                    With .Thread(vKey)
                        If .DataValue("TagName") = "#Comment" Then
                            'コメント
                            SetPropertyComment(vSelectIndex, .DataValue("Comment"))
                        Else
                            mGridProperty.Rows(vSelectIndex).Cells(0).Value = .DataValue("Name")
                            mGridProperty.Rows(vSelectIndex).Cells(1).Value = .DataValue("Value")
                            ' Plain declarations take the caller's vComment flag, which defaults
                            ' to False. Commented ones are always flagged True by
                            ' SetPropertyComment.
                            mGridProperty.Rows(vSelectIndex).Cells(2).Value = vComment
                            vSelectIndex += 1
                        End If
                    End With
                Next
            End With
        End If

        vParentData = Nothing
        Return vSelectIndex
    End Function

    Private Sub SetPropertyComment(ByRef vIndex As Integer, ByVal vComment As String)
        Dim vNewComment As String

        ' Line breaks and tabs are removed so the comment body splits only on ";" and ":".
        vNewComment = GetStringWithRegEx(vComment, "/\*((?:.|\n)*)\*/")
        vNewComment = vNewComment.Replace(vbCr, "")
        vNewComment = vNewComment.Replace(vbLf, "")
        vNewComment = vNewComment.Replace(vbTab, "")
        For Each vToken As String In vNewComment.Split(";")
            Dim vWord() As String = vToken.Split(":")
            If vWord.Length = 2 Then
                ' A row is inserted only when the index has reached the last grid row; otherwise
                ' the existing row is overwritten.
                If mGridProperty.Rows.Count - 1 <= vIndex Then
                    mGridProperty.Rows.Insert(vIndex, 1)
                End If
                mGridProperty.Rows(vIndex).Cells(0).Value = Trim(vWord(0))
                mGridProperty.Rows(vIndex).Cells(1).Value = Trim(vWord(1))
                mGridProperty.Rows(vIndex).Cells(2).Value = True

                vIndex += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies exactly the same cleanup and split rules as SetPropertyComment, so the count matches
    ''' the rows that method writes.
    ''' </summary>
    Private Function GetPropertyCountOfComment(ByVal vComment As String) As Integer
        Dim vCount As Integer = 0

        Dim vNewComment As String
        vNewComment = GetStringWithRegEx(vComment, "/\*((?:.|\n)*)\*/")
        vNewComment = vNewComment.Replace(vbCr, "")
        vNewComment = vNewComment.Replace(vbLf, "")
        vNewComment = vNewComment.Replace(vbTab, "")
        For Each vToken As String In vNewComment.Split(";")
            Dim vWord() As String = vToken.Split(":")
            If vWord.Length = 2 Then
                vCount += 1
            End If
        Next

        Return vCount
    End Function

    ''' <summary>
    ''' Counts the rows a parsed Property node will need: one per #Property node, plus the
    ''' qualifying declarations in each #Comment node. Nodes with other TagName values add nothing.
    ''' </summary>
    Private Function GetPropertyCount(ByVal vThread As DataClass) As Integer
        Dim vCount As Integer = 0

        With vThread
            For Each vKey As String In .Key
                With .Thread(vKey)
                    If .DataValue("TagName") = "#Property" Then
                        vCount += 1
                    ElseIf .DataValue("TagName") = "#Comment" Then
                        vCount += GetPropertyCountOfComment(.DataValue("Comment"))
                    End If
                End With
            Next
        End With

        Return vCount
    End Function

    ''' <summary>
    ''' Writes parsed declarations over the rows from the target index on, adding a row only when
    ''' the index reaches the last grid row. It returns the index just past the last row written.
    ''' </summary>
    Private Function TagAttributePaste(ByVal vText As String, ByVal vIndex As Integer, Optional ByVal vComment As Boolean = False) As Integer
        ' VB starts this at 0, so an empty selection returns 0 just as TagAttributeInsert does.
        Dim vSelectIndex As Integer
        If SelectedRows().Count = 0 Then
            Return vSelectIndex
        End If

        Dim vParentData As DataClass = GetProperty(vText)
        If vParentData.ExistsOfPath("Top\2") Then
            Dim vData As DataClass = vParentData.ThreadOfPath("Top\2")

            If vIndex = 0 Then
                'Ctrl + Vによる入力				
                vSelectIndex = 999999			'ダミー値をセットして、最も小さな値を取得する
                For Each vRow As DataGridViewRow In SelectedRows()
                    If vSelectIndex > vRow.Index Then
                        vSelectIndex = vRow.Index
                    End If
                Next
            Else
                'コンテキスト・メニュよっる入力
                vSelectIndex = vIndex
            End If

            With vData.Thread("Property")
                For Each vKey As String In .Key
                    With .Thread(vKey)
                        If .DataValue("TagName") = "#Comment" Then
                            'コメント
                            SetPropertyComment(vSelectIndex, .DataValue("Comment"))
                        Else
                            If mGridProperty.Rows.Count - 1 <= vSelectIndex Then
                                mGridProperty.Rows.Insert(vSelectIndex, 1)
                            End If
                            mGridProperty.Rows(vSelectIndex).Cells(0).Value = .DataValue("Name")
                            mGridProperty.Rows(vSelectIndex).Cells(1).Value = .DataValue("Value")
                            ' Pasted plain declarations are always uncommented here; there is no
                            ' vComment parameter in play.
                            mGridProperty.Rows(vSelectIndex).Cells(2).Value = False
                            vSelectIndex += 1
                        End If
                    End With
                Next
            End With
        End If

        vParentData = Nothing
        Return vSelectIndex
    End Function

    ''' <summary>CssTextからプロパティを生成する</summary>
    Private Function GetProperty(ByVal vText As String) As DataClass
        Dim vTokenizer As New StringTokenizerOfCssClass(vText)
        vTokenizer.SkipComment = False
        Dim vParser As New ParseOfCssClass(vTokenizer, "", "")

        vParser.Entry()

        ' The parser's Data tree is returned whole; callers look up the Top\2 path in it.
        GetProperty = vParser.Data
    End Function

#Region "Cell Editting"
    ''' <summary>Grid Viewに割付をる手ンドラーを追加する</summary>
    Private Sub EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        ' The grid can reuse one editing text box for many cells, so the old handlers are removed
        ' before new ones are added. Otherwise each key event would fire once for every past edit.
        Try
            If Not TypeOf (e.Control) Is DataGridViewTextBoxEditingControl Then
                Exit Sub
            End If

            Dim vDataGridView As DataGridView = sender

            '前回のハンドラーを削除する
            GridViewTextBoxRemoveHandler()

            'ハンドラーを追加する
            mGridViewTextBox = e.Control
            ' Key handlers are attached only for the PropertyName and PropertyValue columns;
            ' editing in other columns gets none.
            If vDataGridView.CurrentCell.OwningColumn.Name = "PropertyName" Or vDataGridView.CurrentCell.OwningColumn.Name = "PropertyValue" Then
                AddHandler mGridViewTextBox.KeyUp, AddressOf dataGridViewTextBox_KeyUp
                AddHandler mGridViewTextBox.PreviewKeyDown, AddressOf dataGridViewTextBox_PreviewKeyDown
                AddHandler mGridViewTextBox.KeyPress, AddressOf dataGridViewTextBox_KeyPress
            End If

        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>Grid Viewに割付をる手ンドラーを削除する</summary>
    Private Sub GridViewTextBoxRemoveHandler()
        ' Nothing is removed before the first edit, when no text box has been stored yet.
        If Not mGridViewTextBox Is Nothing Then
            '前回のハンドラーを削除する
            RemoveHandler mGridViewTextBox.KeyUp, AddressOf dataGridViewTextBox_KeyUp
            RemoveHandler mGridViewTextBox.PreviewKeyDown, AddressOf dataGridViewTextBox_PreviewKeyDown
            RemoveHandler mGridViewTextBox.KeyPress, AddressOf dataGridViewTextBox_KeyPress
        End If
    End Sub

    ''' <summary>セルのテキスト編集をする時、インクリメンタル式項目検索を行う</summary>
    Private Sub dataGridViewTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' vFocusBack stays True except for Up and Down, which leave the focus with the search
            ' list.
            Dim vFocusBack As Boolean = True
            ' While the IME is composing, the search form is hidden and lookups are suppressed.
            If mApp.ImeInput Then
                mApp.HideIncrementalSearchForm()
                Exit Sub
            End If

            'Shift+矢印キー
            If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.Shift Then
                'Do Nothing
                Exit Sub

                'Ctrl + Cキー
            ElseIf e.Control And e.KeyCode = Keys.C Then
                'Do Nothing
                Exit Sub

                'Ctrl + A キー
            ElseIf e.Control And e.KeyCode = Keys.A Then
                'Do Nothing
                Exit Sub

ElseIf e.KeyCode = Keys.ControlKey Then
                'Do Nothing
                Exit Sub

                'ホームキー
            ElseIf e.KeyCode = Keys.Home Then
                'Do Nothing
                Exit Sub

                'エンドキー
            ElseIf e.KeyCode = Keys.End Then
                'Do Nothing
                Exit Sub

                'F2キー
            ElseIf e.KeyCode = Keys.F2 Then
                'Do Nothing
                Exit Sub

            ElseIf e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
                ' With the search form already visible, Up and Down move focus into it so the
                ' arrows pick a candidate rather than move the grid cursor.
                vFocusBack = False
                If mFormIncrementalSearch.Visible Then
                    mFormIncrementalSearch.Focus()
                    Exit Sub
                End If
            End If

            ' Any text selection in the editor hides the search form instead of searching.
            If sender.SelectionLength > 0 Then
                mApp.HideIncrementalSearchForm()
                Exit Sub
            End If
            ' An empty setting type means the toolbar's setting name matched none, and no search
            ' runs.
            Dim vSettingType As String = mApp.ExistsSettingType(mForm.ToolStripWriteSetting.Text)
            If vSettingType.Length > 0 Then
                Dim vWordType = gConfig.ThreadOfPath("\Home\Css\SettingTypeList\").Thread(vSettingType).Thread("CssWord").Thread("CssWordType")

                If Not mGridProperty.CurrentCell Is Nothing Then
                    '選択セルがプロパティ名の時だけ入力保管を行う
                    If mGridProperty.CurrentCell.ColumnIndex = 0 AndAlso vWordType.Thread("chkCssPropertyOfWord").DataValue("Checked") = "False" Then
                        ' mWordData is made new before the search, since the callback below fills
                        ' it with one entry per result row.
                        mWordData = New DataClass
                        gAppLibrary.FullTextSearch = False
                        ' The search text comes from the setting's txtCssPropertyOfWord, and each
                        ' result row is passed to SearchResultOfCssPropertyIncremental.
                        gAppLibrary.Search(vWordType.Thread("txtCssPropertyOfWord").DataValue("Text"), AddressOf SearchResultOfCssPropertyIncremental, True)
                        mFormIncrementalSearch.MultiWord = False
                        Me.FormIncrementalSearch.DispWord(mWordData, sender)
                        ShowIncrementalSearch(sender, vFocusBack)
                    End If
                End If
                vWordType = Nothing
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>Cssプロパティ名検索結果を追加する</summary>
    Public Sub SearchResultOfCssPropertyIncremental(ByVal vReader As SQLite.SQLiteDataReader)
        ' Adds each row's TextData column as a Text value in a new child node of mWordData, which
        ' DispWord then lists.
        With vReader
            mWordData.CreateThread("").AddData(.GetString(.GetOrdinal("TextData")), "Text")
        End With
    End Sub

#End Region

#Region "Handler"
    ''' <summary>プロパティ・グリッドのイベント・ハンドラーを設定する</summary>
    Overrides Sub GridPropertyAddHandler(ByVal vGridView As DataGridView)
        ' The common base handlers are attached first, then the four handlers this class adds;
        ' GridPropertyRemoveHandler must mirror this list.
        GridPropertyAddHandlerCommon(vGridView)
        AddHandler vGridView.MouseDown, AddressOf MouseDown
        AddHandler vGridView.DragDrop, AddressOf DragDrop
        AddHandler vGridView.DragEnter, AddressOf DragEnter
        AddHandler vGridView.EditingControlShowing, AddressOf EditingControlShowing
    End Sub

    ''' <summary>プロパティ・グリッドのイベント・ハンドラーを削除する</summary>
    Public Overrides Sub GridPropertyRemoveHandler(ByVal vGridView As DataGridView)
        ' Detaches the same five groups of handlers that GridPropertyAddHandler attaches.
        GridPropertyRemoveHandlerCommon(vGridView)
        RemoveHandler vGridView.MouseDown, AddressOf MouseDown
        RemoveHandler vGridView.DragDrop, AddressOf DragDrop
        RemoveHandler vGridView.DragEnter, AddressOf DragEnter
        RemoveHandler vGridView.EditingControlShowing, AddressOf EditingControlShowing
    End Sub

#End Region

#Region "IDisposable Support"
    Public Overrides Sub Dispose()
        ' Handlers are removed from the form's grdCssProperty, so they come off only if that grid
        ' is the one passed to the constructor.
        GridPropertyRemoveHandler(mForm.grdCssProperty)
        ' The current editing text box also drops its key handlers, so the class is not kept alive
        ' through it.
        GridViewTextBoxRemoveHandler()
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
