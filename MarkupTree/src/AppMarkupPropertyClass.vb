' Drives the attribute grid of the markup editor, where each row holds an attribute name in column
' 0, its value in column 1, and in column 2 a flag that marks a value written as an explicit empty
' pair of quotes. Mouse clicks are routed to either a row menu or a cell menu; the menu is rebuilt
' on every click and bound to the grid, and every menu choice returns through one click handler
' that cuts, copies, pastes, inserts, deletes, starts multi-line editing or picks a color. Copy
' turns the selected rows into attribute text on the clipboard, and paste and insert parse that
' text back into rows through the HTML parser. Dropping an image file adds src, width and height
' rows, and typing in a name or value cell feeds an incremental search popup. Grid handlers are
' attached in the constructor and detached in pairs in Dispose.
Imports System.IO
Imports MarkupTreeLib.BelvoRo.VB

Public Class AppMarkupPropertyClass
  Inherits AppBasePropertyClass

  ''' <summary>
  ''' The menu currently bound to the grid. It is cleared and replaced every time a row or cell menu
  ''' is built, so it only reflects the most recent click.
  ''' </summary>
  Private mTagAttributeContextMenu As AppMarkupAttributeMenuClass
  ''' <summary>
  ''' Delegate handed to every new menu so that all menu items report back to
  ''' TagAttributeContextMenuClick.
  ''' </summary>
  Private mTagAttributeContextMenuClick As BaseContextMenuClass.dClick


  Public Sub New(ByRef vForm As FormMarkupMain, ByRef vGridProperty As DataGridView, ByRef vFormIncrementalSearch As FormIncrementalSearch, ByVal vMarkupApp As AppMarkupApplicationClass)

    ' The base class must set up mGridProperty before the next call, because the overridden
    ' GridPropertyAddHandler attaches this class's handlers to it.
    MyBase.New(vForm, vGridProperty, vFormIncrementalSearch, vMarkupApp)

    GridPropertyAddHandler(mGridProperty)

  End Sub


  '**********************************************
  '*　タグ･属性選択エリアマウスダウン
  '**********************************************
  Public Overrides Sub MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Try
      Dim vView As DataGridView = CType(sender, DataGridView)
      Dim vHitTest As DataGridView.HitTestInfo
      ' While a cell is being edited, no custom menu is built. A click on empty grid space commits
      ' the edit, and any other click leaves the edit control to handle the mouse itself.
      If vView.EditingControl IsNot Nothing Then
        vHitTest = vView.HitTest(e.X, e.Y)
        If vHitTest.Type = DataGridViewHitTestType.None Then
          mGridProperty.EndEdit()
        End If
        Exit Sub
      End If

      vHitTest = vView.HitTest(e.X, e.Y)
      Select Case vHitTest.Type
        Case DataGridViewHitTestType.None


          ' A click on empty space reuses the first selected cell, so the menu matches the current
          ' selection. Nothing happens when no cell is selected.
          If mGridProperty.SelectedCells.Count > 0 Then
            '行全体の選択状態　属性名
            If mGridProperty.SelectedCells.Count > 0 AndAlso mGridProperty.Rows(mGridProperty.SelectedCells(0).RowIndex).Selected Then
              CreateRowHeaderMenu(e, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
              '個別のセル
            Else
              CreateCellMenu(e, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
            End If
          End If
        Case DataGridViewHitTestType.Cell
          ' When the first selected cell's row is fully selected, a click on any cell keeps the
          ' row menu for that selection instead of switching to a single-cell menu.
          If mGridProperty.SelectedCells.Count > 0 AndAlso mGridProperty.Rows(mGridProperty.SelectedCells(0).RowIndex).Selected Then
            '行全体の選択状態　属性名
            CreateRowHeaderMenu(e, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)

          Else
            CreateCellMenu(e, vHitTest.ColumnIndex, vHitTest.RowIndex)
          End If

        Case DataGridViewHitTestType.RowHeader
          ' On the row header the hit test gives a column index of -1; the row menu only uses the
          ' row index.
          CreateRowHeaderMenu(e, vHitTest.ColumnIndex, vHitTest.RowIndex)

      End Select
    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub

  '**********************************************
  '*　セルメニュー表示
  '***********************************************
  Public Overrides Sub CreateCellMenu(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer)
    ' Records the clicked cell. The MultiLine and ColorPicker menu items act on this cell later,
    ' after the menu closes.
    mClickColumnIndex = vColumnIndex
    mClickRowIndex = vRowIndex

    If e IsNot Nothing AndAlso e.Button = MouseButtons.Right Then
      With mGridProperty
        If .EditingControl IsNot Nothing Then
          ' A right click on the cell that is already being edited returns early, so the text
          ' box's own cut/copy/paste menu appears instead of the custom one. A right click on
          ' another cell commits the edit first.
          If .CurrentCell.ColumnIndex = vColumnIndex And .CurrentCell.RowIndex = vRowIndex Then
            Return
          End If
          'デフォルトのテキスト入力での右クリックメニュー操作は許可する。その提えに関して、独自のセルの右クリックメニュー追加しない。　2014/06/26
          .EndEdit()
        End If
      End With
    End If	'2014/06/26 Add

    ' The grid's menu is detached before any rebuild. A column index outside 0–2 therefore leaves
    ' the grid with no menu at all.
    mGridProperty.ContextMenuStrip = Nothing
    ' Name and flag columns get a menu built with vValue False; the value column gets one built
    ' with True. A left click still rebuilds the menu and the selection but does not show the
    ' menu.
    If vColumnIndex = 0 Or vColumnIndex = 2 Then
      'プロパティ
      CreatePropertyContextMenuOfCell(vColumnIndex, vRowIndex, False)
      If e IsNot Nothing AndAlso e.Button = MouseButtons.Right Then
        If mTagAttributeContextMenu IsNot Nothing Then
          mTagAttributeContextMenu.ContextMenuStrip.Show(mGridProperty, e.Location)
        End If
      End If

    ElseIf vColumnIndex = 1 Then
      'プロパティのValueの場合
      CreatePropertyContextMenuOfCell(vColumnIndex, vRowIndex, True)
      If e IsNot Nothing AndAlso e.Button = MouseButtons.Right Then
        If mTagAttributeContextMenu IsNot Nothing Then
          mTagAttributeContextMenu.ContextMenuStrip.Show(mGridProperty, e.Location)
        End If
      End If
    End If

  End Sub

  '**********************************************
  '*　行全体選択メニュー表示
  '***********************************************
  Public Overrides Sub CreateRowHeaderMenu(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer)

    ' The menu is rebuilt and the row selected even on a left click, so that a later menu key or
    ' right click uses the grid's ContextMenuStrip.
    CreateTagAttributeContextMenu(vColumnIndex, vRowIndex)

    If e IsNot Nothing AndAlso e.Button = MouseButtons.Right Then
      With mGridProperty
        If .EditingControl IsNot Nothing Then
          .EndEdit()
        End If
      End With

      If mTagAttributeContextMenu IsNot Nothing Then
        mTagAttributeContextMenu.ContextMenuStrip.Show(mGridProperty, e.Location)
      End If
    End If

  End Sub

  '**********************************************
  '*　タグ属性エリアドラッグアンドドロップ
  '**********************************************
  Public Overrides Sub DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    Try
      ' Only the first dropped path is used. A drag that carries no file list gives Nothing here,
      ' and the resulting exception is reported through ErrorMessage.
      Dim pathes() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

      '複数のファイルを選択した場合
      If pathes.Length < 1 Then Exit Sub
      Dim vPath As String = Path.GetFullPath(pathes(0))

      ' The extension check ignores case, so ".Png" matches. Any other file type is ignored
      ' silently.
      If Path.GetExtension(vPath).ToUpper = ".JPG" Or Path.GetExtension(vPath).ToUpper = ".GIF" Or Path.GetExtension(vPath).ToUpper = ".PNG" Then
        Dim vEndRow As Integer = mGridProperty.Rows.Count
        Dim vBitmap As Bitmap = Nothing
        ' The image is opened only to read its pixel size and is disposed once the rows are
        ' filled.
        vBitmap = New Bitmap(vPath)
        ' Three rows are inserted before the grid's last row, which keeps that last row at the
        ' bottom. Example: with 5 rows, vEndRow is 5, the rows are inserted at index 4 and become
        ' 4, 5 and 6, and the old last row moves to index 7.
        mGridProperty.Rows.Insert(vEndRow - 1, 3)
        mGridProperty.Rows(vEndRow - 1).Cells(0).Value = "src"
        ' src is stored relative to the open document's path so that the markup refers to the
        ' image from the document's own folder.
        mGridProperty.Rows(vEndRow - 1).Cells(1).Value = GetRelativePath(vPath, mApp.OpenFilePath)
        mGridProperty.Rows(vEndRow - 1).Cells(2).Value = False
        mGridProperty.Rows(vEndRow).Cells(0).Value = "width"
        mGridProperty.Rows(vEndRow).Cells(1).Value = CStr(vBitmap.Width)
        mGridProperty.Rows(vEndRow).Cells(2).Value = False
        mGridProperty.Rows(vEndRow + 1).Cells(0).Value = "height"
        mGridProperty.Rows(vEndRow + 1).Cells(1).Value = CStr(vBitmap.Height)
        mGridProperty.Rows(vEndRow + 1).Cells(2).Value = False
        vBitmap.Dispose()
        mGridProperty.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
      End If
    Catch ex As Exception
      ErrorMessage(ex)
    End Try

  End Sub

  '**********************************************
  '* 属性かタグ名のメニュー
  '**********************************************
  Private Sub CreateTagAttributeContextMenu(ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer)

    ' The old menu is detached from the grid and cleared before a new one is created for the
    ' clicked row.
    mTagAttributeContextMenuClick = AddressOf TagAttributeContextMenuClick

    If mTagAttributeContextMenu IsNot Nothing Then
      mGridProperty.ContextMenuStrip = Nothing
      mTagAttributeContextMenu.AllClear()
    End If
    mTagAttributeContextMenu = New AppMarkupAttributeMenuClass(mForm, vRowIndex)
    mTagAttributeContextMenu.AddCustomMenu(mTagAttributeContextMenuClick)
    ' Other rows are deselected only when the clicked row is not already selected, so a right
    ' click inside a multi-row selection keeps the whole selection for cut, copy or delete.
    If mGridProperty.Rows(vRowIndex).Selected = False Then
      mGridProperty.ClearSelection()
      mGridProperty.Rows(vRowIndex).Selected = True
    End If
    mGridProperty.ContextMenuStrip = mTagAttributeContextMenu.ContextMenuStrip
  End Sub


  Private Sub CreatePropertyContextMenuOfCell(ByVal vColumnIndex As Integer, ByVal vRowIndex As Integer, ByVal vValue As Boolean)

    mTagAttributeContextMenuClick = AddressOf TagAttributeContextMenuClick

    If mTagAttributeContextMenu IsNot Nothing Then
      mGridProperty.ContextMenuStrip = Nothing
      mTagAttributeContextMenu.AllClear()
    End If
    mTagAttributeContextMenu = New AppMarkupAttributeMenuClass(mForm, vRowIndex)
    ' vValue tells the menu whether it is being built for the value column, as passed in from
    ' CreateCellMenu.
    mTagAttributeContextMenu.AddCustomMenuOfCell(mTagAttributeContextMenuClick, vValue)

    ' Same selection rule as the row menu, applied to a single cell.
    If mGridProperty.Item(vColumnIndex, vRowIndex).Selected = False Then
      mGridProperty.ClearSelection()
      mGridProperty.Item(vColumnIndex, vRowIndex).Selected = True
    End If
    mGridProperty.ContextMenuStrip = mTagAttributeContextMenu.ContextMenuStrip
  End Sub


  '**********************************************
  '*　属性かタグ名での右クリックメニュー選択
  '**********************************************
  Private Sub TagAttributeContextMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Try
      ' Commits any pending cell edit so that copy, cut and paste see the text that was just
      ' typed.
      mGridProperty.EndEdit()
      ' The menu item's Tag is read late-bound and chooses the action. A Tag that matches no case
      ' only causes the resize and refresh below.
      Select Case sender.tag
        Case "Cut"
          TagAttributeCopy()
          ' Rows are removed only when the grid holds more than one row, so the last remaining row
          ' is never deleted. Cut copies first, so the clipboard holds the rows before they go.
          If mGridProperty.Rows.Count > 1 Then
            For Each vRow As DataGridViewRow In mGridProperty.SelectedRows
              mGridProperty.Rows.Remove(vRow)
            Next
          End If

        Case "Copy"
          TagAttributeCopy()

        Case "Insert"
          TagAttributeInsert()

        Case "InsertSpace"
          InsertSpaceLine()

        Case "Paste"
          TagAttributePaste()

        Case "Delete"
          ' Scrolls back to the first column before removing rows, so the view does not stay on a
          ' column offset after the rows change.
          mGridProperty.FirstDisplayedScrollingColumnIndex = 0
          If mGridProperty.Rows.Count > 1 Then
            For Each vRow As DataGridViewRow In mGridProperty.SelectedRows
              mGridProperty.Rows.Remove(vRow)
            Next
          End If

        Case "CellCut"
          CellEdit(enumEditMode.eCut)
        Case "CellCopy"
          CellEdit(enumEditMode.eCopy)
        Case "CellPaste"
          CellPaste()
        Case "CellDelete"
          mGridProperty.FirstDisplayedScrollingColumnIndex = 0
          CellEdit(enumEditMode.eDelete)
        Case "MultiLine"
          ' Edits the cell recorded by CreateCellMenu, not the current selection. The flag is set
          ' before BeginEdit so that the edit starts in multi-line mode.
          mGridProperty.CurrentCell = mGridProperty.Item(mClickColumnIndex, mClickRowIndex)
          mMultiLineEdit = True
          mGridProperty.BeginEdit(True)
        Case "ColorPicker"
          ColorSelect()
      End Select

      ' Auto-resize is skipped for MultiLine, so the columns and rows are not resized while the
      ' multi-line edit is open.
      If sender.tag <> "MultiLine" Then
        With mGridProperty
          .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
          .AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
        End With
      End If
      mGridProperty.Refresh()
    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub

  Private Sub ColorSelect()
    Dim vSelectionColorCode As String = ""
    ' The dialog opens with the first #RRGGBB code found in the clicked cell, or with an empty
    ' string when there is none.
    If mGridProperty.Item(mClickColumnIndex, mClickRowIndex).Value IsNot Nothing Then
      vSelectionColorCode = CommonLibClass.GetStringWithRegEx(CStr(mGridProperty.Item(mClickColumnIndex, mClickRowIndex).Value), "(#[0-9A-Fa-f]{6})", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End If
    vSelectionColorCode = mApp.ShowColorDialog(vSelectionColorCode, gConfig, mForm)
    ' A cancelled dialog returns "" and leaves the cells unchanged.
    If vSelectionColorCode = "" Then
      Exit Sub
    End If
    ' Only value-column cells in the selection change. Any name or flag cells that are selected
    ' are skipped.
    For Each vCell As DataGridViewCell In mGridProperty.SelectedCells
      If vCell.ColumnIndex = 1 Then
        Dim vColorCode As String
        If vCell.Value Is Nothing Then
          vColorCode = ""
        Else
          vColorCode = CStr(vCell.Value)
        End If
        vColorCode = CommonLibClass.GetStringWithRegEx(vColorCode, "(#[0-9A-Fa-f]{6})", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' A value with no hex code is replaced entirely by the chosen color. Otherwise every hex
        ' code in the value is replaced. Example: "color:#ff0000;border:1px solid #00FF00" with
        ' "#123456" chosen becomes "color:#123456;border:1px solid #123456".
        If vColorCode = "" Then
          vColorCode = vSelectionColorCode
        Else
          vColorCode = System.Text.RegularExpressions.Regex.Replace(CStr(vCell.Value), "(#[0-9A-Fa-f]{6})", vSelectionColorCode)
        End If
        If vColorCode <> "" Then
          vCell.Value = vColorCode
        End If
      End If
    Next

  End Sub

  '**********************************************
  '*　属性名をコピー(LANG="jp"コピー処理の為)
  '**********************************************
  Private Sub TagAttributeCopy()
    With mGridProperty
      ' Each row's text is keyed by its row index. This allows the result to be sorted into grid
      ' order, because SelectedRows follows the order in which rows were selected.
      Dim vAllData As New DataClass
      For Each vRow As DataGridViewRow In .SelectedRows

        ' A flagged row is written as name="" or, when the name is blank, as a bare "". An
        ' unflagged row gives "value" for a blank name (or nothing if the value is blank too), the
        ' bare name for a blank value, or name="value" otherwise.
        If vRow.Cells(2).Value = True Then
          If Trim(CStr(vRow.Cells(0).Value)) = "" Then
            vAllData.AddData("""""", CStr(vRow.Index))
          Else
            vAllData.AddData(vRow.Cells(0).Value & "=""""", CStr(vRow.Index))
          End If
        Else
          If Trim(CStr(vRow.Cells(0).Value)) = "" Then
            If Trim(CStr(vRow.Cells(1).Value)) <> "" Then
              vAllData.AddData("""" & vRow.Cells(1).Value & """", CStr(vRow.Index))
            End If
          Else
            If Trim(CStr(vRow.Cells(1).Value)) = "" Then
              vAllData.AddData(CStr(vRow.Cells(0).Value), CStr(vRow.Index))
            Else
              vAllData.AddData(vRow.Cells(0).Value & "=""" & vRow.Cells(1).Value & """", CStr(vRow.Index))
            End If
          End If

        End If
      Next
      ' Sorting the keys as numbers keeps row 10 after row 9. Example: selecting row 2 (alt="x")
      ' before row 0 (src="a.png") still gives src="a.png" alt="x".
      vAllData.Sort(DataClass.eSortOrder.Ascending, DataClass.eItemType.Key, DataClass.eValueType.Numeric)

      ' Entries are joined with single spaces and end with CRLF, which is the same attribute-list
      ' form that TagAttributeInsert and TagAttributePaste parse.
      Clipboard.SetText(vAllData.GetAllDataValue(" ") & vbCrLf)
    End With
  End Sub

  '**********************************************
  '*　属性名をペースト
  '**********************************************
  Private Sub TagAttributeInsert()
    If SelectedRows().Count = 0 Then Exit Sub

    ' The clipboard text is wrapped in a dummy element so that the HTML parser reads it as the
    ' attribute list of one tag. "Top\1" is the first parsed element, and its AttributeName and
    ' AttributeValue threads share keys.
    Dim vAttributeName As DataClass = GetAttribute("<xxx " & Clipboard.GetText() & "></xxx>", mApp.EmptyElement)


    If vAttributeName.ExistsOfPath("Top\1") Then
      Dim vTempData As DataClass = vAttributeName.ThreadOfPath("Top\1")

      ' Finds the smallest selected row index, so new rows go above the topmost selected row.
      ' 999999 acts as the starting maximum.
      Dim vInsertRow As Integer = 999999
      For Each vRow As DataGridViewRow In SelectedRows()
        If vInsertRow > vRow.Index Then vInsertRow = vRow.Index
      Next
      ' All rows are inserted at once, one for each parsed attribute, so the existing rows are
      ' pushed down rather than overwritten.
      mGridProperty.Rows.Insert(vInsertRow, vTempData.Thread("AttributeName").Count)
      For Each vKey As String In vTempData.Thread("AttributeName").Key
        mGridProperty.Rows(vInsertRow).Cells(0).Value = vTempData.Thread("AttributeName").DataValue(vKey)
        mGridProperty.Rows(vInsertRow).Cells(1).Value = DeleteQuart(vTempData.Thread("AttributeValue").DataValue(vKey))
        ' A raw value that is exactly two quote characters sets the empty-value flag, which is the
        ' same form TagAttributeCopy writes for flagged rows. DeleteQuart supplies the displayed
        ' value.
        If vTempData.Thread("AttributeValue").DataValue(vKey) = """""" Then
          mGridProperty.Rows(vInsertRow).Cells(2).Value = True
        Else
          mGridProperty.Rows(vInsertRow).Cells(2).Value = False
        End If
        vInsertRow += 1
      Next

      vTempData = Nothing
    End If
    vAttributeName = Nothing

  End Sub

  '**********************************************
  '*　属性名をペースト
  '**********************************************
  Private Sub TagAttributePaste()
    ' Unlike insert, paste requires the clipboard to contain text.
    If SelectedRows().Count = 0 OrElse Clipboard.ContainsText = False Then Exit Sub

    Dim vAttributeName As DataClass = GetAttribute("<xxx " & Clipboard.GetText() & "></xxx>", mApp.EmptyElement)

    If vAttributeName.ExistsOfPath("Top\1") Then

      Dim vTempData As DataClass = vAttributeName.ThreadOfPath("Top\1")

      Dim vInsertRow As Integer = 999999
      For Each vRow As DataGridViewRow In SelectedRows()
        If vInsertRow > vRow.Index Then vInsertRow = vRow.Index
      Next

      ' Paste overwrites rows starting at the topmost selected row and adds a row only when it
      ' reaches the grid's last row, so that last row stays at the bottom. Example: with 4 rows
      ' and row 1 selected, three attributes overwrite rows 1 and 2, then a row is inserted at
      ' index 3 for the third.
      For Each vKey As String In vTempData.Thread("AttributeName").Key
        If mGridProperty.Rows.Count - 1 <= vInsertRow Then
          mGridProperty.Rows.Insert(vInsertRow, 1)
        End If
        mGridProperty.Rows(vInsertRow).Cells(0).Value = vTempData.Thread("AttributeName").DataValue(vKey)
        mGridProperty.Rows(vInsertRow).Cells(1).Value = DeleteQuart(vTempData.Thread("AttributeValue").DataValue(vKey))
        If vTempData.Thread("AttributeValue").DataValue(vKey) = """""" Then
          mGridProperty.Rows(vInsertRow).Cells(2).Value = True
        Else
          mGridProperty.Rows(vInsertRow).Cells(2).Value = False
        End If
        vInsertRow += 1
      Next

      vTempData = Nothing
    End If
    vAttributeName = Nothing

  End Sub

  Private Function GetAttribute(ByVal vText As String, ByVal vEmptyElement As System.Collections.Hashtable) As DataClass
    ' The tokenizer takes the application's current tokenizer options before parsing, so these
    ' snippets are read under the same options as the rest of the application.
    Dim vSt As New StringTokenizerOfHtmlClass(vText)

    CType(mApp, AppMarkupApplicationClass).SetStOptions(vSt)

    Dim DlgIsEmptyElement As New ParseOfHtmlClass.DelegateisEmptyElement(AddressOf isEmptyElement)
    ' The parser checks tag names through isEmptyElement against the given table. Entry runs the
    ' parse, and Data holds the resulting tree.
    Dim vParseOfTag As New ParseOfHtmlClass(vSt, DlgIsEmptyElement, vEmptyElement, False)
    vParseOfTag.Entry()
    Return vParseOfTag.Data
  End Function

  Public Function isEmptyElement(ByVal vTag As String, ByRef vEmptyElement As System.Collections.Hashtable) As Boolean

    ' The tag is upper-cased before the lookup, so a match happens only when the table stores its
    ' keys in upper case.
    Return vEmptyElement.ContainsKey(vTag.ToUpper)

  End Function

  Private Sub EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
    Try

      If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then

        Dim vView As DataGridView = CType(sender, DataGridView)
        ' Handlers are removed from the previous edit text box before being added again. The grid
        ' can hand back the same control, and without this each key would fire the handlers more
        ' than once.
        GridViewTextBoxRemoveHandler()
        mGridViewTextBox = CType(e.Control, DataGridViewTextBoxEditingControl)
        With vView
          ' Key handlers for the incremental search are attached only in the columns named
          ' PropertyName and PropertyValue. The text box is still remembered for any other column,
          ' so a later removal targets it.
          If .CurrentCell.OwningColumn.Name = "PropertyName" Or .CurrentCell.OwningColumn.Name = "PropertyValue" Then
            AddHandler mGridViewTextBox.KeyUp, AddressOf dataGridViewTextBox_KeyUp
            AddHandler mGridViewTextBox.PreviewKeyDown, AddressOf dataGridViewTextBox_PreviewKeyDown
            AddHandler mGridViewTextBox.KeyPress, AddressOf dataGridViewTextBox_KeyPress
          End If

        End With
      End If
    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub

  Private Sub GridViewTextBoxRemoveHandler()
    If mGridViewTextBox IsNot Nothing Then
      RemoveHandler mGridViewTextBox.KeyUp, AddressOf dataGridViewTextBox_KeyUp
      RemoveHandler mGridViewTextBox.PreviewKeyDown, AddressOf dataGridViewTextBox_PreviewKeyDown
      RemoveHandler mGridViewTextBox.KeyPress, AddressOf dataGridViewTextBox_KeyPress

    End If
  End Sub

  Private Sub dataGridViewTextBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Try

      ' sFocusBack is reset to True on every key. It is False only for Up/Down, and it is passed
      ' to ShowIncrementalSearch.
      Static sFocusBack As Boolean
      sFocusBack = True

      If mApp.ImeInput Then
        mApp.HideIncrementalSearchForm() 'IMEで入力中は、検索ウィンドウを表示しない 2014/01/15
        Return
      End If

      If mGridProperty.Rows(mGridProperty.CurrentCell.RowIndex).DefaultCellStyle.WrapMode = DataGridViewTriState.True Then
        Exit Sub	'2013/10/11 wrapmode=tureのとき、インクリメンタルサーチをしない
      End If

      ' Caret moves, Shift, Ctrl+C, Ctrl+A, Ctrl, Home, End and F2 do not change the search, so
      ' they leave the popup as it is.
      If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right OrElse e.Shift OrElse (e.Control And e.KeyCode = Keys.C) OrElse (e.Control And e.KeyCode = Keys.A) OrElse e.KeyCode = Keys.ControlKey OrElse e.KeyCode = Keys.Home OrElse e.KeyCode = Keys.End OrElse e.KeyCode = Keys.F2 Then Exit Sub
      If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
        sFocusBack = False
        ' Up/Down move focus into a visible popup so that the arrow keys move through its list.
        ' When the popup is hidden they fall through to the search below.
        If mFormIncrementalSearch.Visible Then
          mFormIncrementalSearch.Focus()
          Exit Sub
        End If
      End If

      ' Selected text in the edit box hides the popup instead of searching.
      If sender.SelectionLength > 0 Then
        mApp.HideIncrementalSearchForm()
        Exit Sub
      End If

      ' No search happens unless the setting named in the toolbar is known to the application. Its
      ' word options come from the configuration tree under that setting.
      Dim vSettingName As String = mApp.ExistsSettingType(mForm.ToolStripWriteSetting.Text)
      If vSettingName.Length > 0 Then

        Dim vWordSearchOption As DataClass = gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSettingName).Thread("Word").Thread("WordType")
        With mGridProperty
          If .CurrentCell.ColumnIndex = 0 Then
            '単語登録検索リスト
            If vWordSearchOption.Thread("chkPropertyOfWord").DataValue("Checked") = "False" Then
              mWordData = New DataClass
              gAppLibrary.FullTextSearch = False
              gAppLibrary.Search(vWordSearchOption.Thread("txtPropertyOfWord").DataValue("Text"), AddressOf SearchResultOfTagAttributeIncremental, True)

              mFormIncrementalSearch.MultiWord = False
              mFormIncrementalSearch.DispWord(mWordData, sender)


              Dim vRect As Rectangle = mGridProperty.GetCellDisplayRectangle(mGridProperty.CurrentCell.ColumnIndex, mGridProperty.CurrentCell.RowIndex, True)

              ' The popup is placed just under the current cell, 2 pixels from the grid's left
              ' edge, converted to screen coordinates.
              mFormIncrementalSearch.Location = mGridProperty.PointToScreen(New Point(2, vRect.Bottom))	'(2013/10/16T)依頼04-1  Dd 2017/08/06

              ShowIncrementalSearch(sender, sFocusBack)
            End If

          ElseIf .CurrentCell.ColumnIndex = 1 Then
            '属性値の場合
            Dim vTagName As String = ""
            Dim vTempCell As DataGridViewCell = mGridProperty.CurrentCell
            ' The attribute name is read from the cell to the left of the current value cell and
            ' decides which list is offered.
            If mGridProperty.Item(vTempCell.ColumnIndex - 1, vTempCell.RowIndex).Value IsNot Nothing Then
              vTagName = CStr(mGridProperty.Item(vTempCell.ColumnIndex - 1, vTempCell.RowIndex).Value)
            End If
            vTempCell = Nothing
            ' Without an open file path no class or id list is built.
            If mApp.OpenFilePath = "" Then Exit Sub

            ' The names are compared in upper case, so "class" and "Id" also match. class offers
            ' selectors read with the "." prefix, id those with "#", and both allow more than one
            ' word.
            If vTagName.ToUpper = "CLASS" Then
              mApp.CssClassList.Clear()
              mApp.CssClassList.GetCssClassList(mApp.Setting, ".")
              mFormIncrementalSearch.MultiWord = True
              mFormIncrementalSearch.DispWord(mApp.CssClassList.Data, sender)
              ShowIncrementalSearch(sender, sFocusBack)
            ElseIf vTagName.ToUpper = "ID" Then
              mApp.CssClassList.Clear()
              mApp.CssClassList.GetCssClassList(mApp.Setting, "#")
              mFormIncrementalSearch.MultiWord = True
              mFormIncrementalSearch.DispWord(mApp.CssClassList.Data, sender)
              ShowIncrementalSearch(sender, sFocusBack) '2013/11/19

            End If
          End If
        End With


      End If

    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub

  Public Sub SearchResultOfTagAttributeIncremental(ByVal vReader As System.Data.SQLite.SQLiteDataReader)

    With vReader
      ' Called once per result row. Each row's TextData column becomes a new entry under the key
      ' "Text" in mWordData, which must be created before the search starts.
      mWordData.CreateThread("").AddData(.GetString(.GetOrdinal("TextData")), "Text")
    End With

  End Sub

  Public Overrides Sub GridPropertyAddHandler(ByVal vGridView As DataGridView)

    ' Attaches the handlers shared with the base class, then this class's mouse, drag and
    ' edit-control handlers. GridPropertyRemoveHandler must mirror this list.
    GridPropertyAddHandlerCommon(vGridView)

    AddHandler vGridView.MouseDown, AddressOf MouseDown

    AddHandler vGridView.DragDrop, AddressOf DragDrop
    AddHandler vGridView.DragEnter, AddressOf DragEnter


    AddHandler vGridView.EditingControlShowing, AddressOf EditingControlShowing

  End Sub

  Public Overrides Sub GridPropertyRemoveHandler(ByVal vGridView As DataGridView)

    ' Detaches the same handlers that GridPropertyAddHandler attached; RemoveHandler only matches
    ' delegates made from the same methods.
    GridPropertyRemoveHandlerCommon(vGridView)

    RemoveHandler vGridView.MouseDown, AddressOf MouseDown

    RemoveHandler vGridView.DragDrop, AddressOf DragDrop
    RemoveHandler vGridView.DragEnter, AddressOf DragEnter


    RemoveHandler vGridView.EditingControlShowing, AddressOf EditingControlShowing

  End Sub

  Public Overloads Overrides Sub Dispose()
    ' Grid handlers are detached from the form's property grid, and the edit text box's key
    ' handlers too, before the base disposal runs.
    GridPropertyRemoveHandler(mForm.grdMarkupProperty)
    GridViewTextBoxRemoveHandler()
    Dispose(True)
    ' Finalization is skipped because cleanup has already run.
    GC.SuppressFinalize(Me)
  End Sub

End Class
